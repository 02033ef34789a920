''' <summary>
''' Reads and writes dock and yard configuration rows in the ConfiguracionAndenPatio table. Each row
''' is identified by the IDBodega, IDCompania and IDTipoRecepcion values held in the properties.
''' Callers fill the properties and then call a public data method, which forwards to a private
''' version. That version builds SQL text, runs it through the object returned by
''' TipoDB("strConnSQL"), and copies that object's Err and ErrorStr into the inherited _Err and
''' _ErrorStr. Assigning Comando moves all later calls onto that command, and SeleccionaProceso
''' loads one keyed row back into the properties, including the read-only names taken from joined
''' tables.
''' </summary>
Public Class ConfiguracionAndenPatio_Class
    Inherits EntidadGenerica_Class

#Region "Variables"

    ''' <summary>
    ''' Command supplied by the caller; it is used only while _EsTransaccion is True, passed as the
    ''' extra argument to EjecutaDB or SeleccionaDB.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Starts False, so calls run without Comando. The Comando setter turns it on and nothing in
    ''' this class turns it back off, so once a command is assigned, every later statement and query
    ''' on this instance uses it.
    ''' </summary>
    Private _EsTransaccion As Boolean = False

    ''' <summary>
    ''' With _IDCompania and _IDTipoRecepcion this forms the row key used by Elimina, Modifica and
    ''' SeleccionaLlave; a zero IDBodega means no bodega filter only in SeleccionaBuscaGeneral.
    ''' </summary>
    Private _IDBodega As Long
    Private _IDCompania As Long
    Private _IDTipoRecepcion As Integer
    ''' <summary>
    ''' The ten Asigna and Asocia fields are written as quoted text and are the only columns
    ''' Modifica changes.
    ''' </summary>
    Private _AsignaAndenEnIngreso As String
    Private _AsignaCajonEnIngreso As String
    Private _AsignaAndenEnPatio As String
    Private _AsignaCajonEnPatio As String
    Private _AsociaDoctoIngresoEnIngreso As String
    Private _AsociaDoctoSalidaEnIngreso As String
    Private _AsociaEmbarqueEnIngreso As String
    Private _AsociaDoctoIngresoEnPatio As String
    Private _AsociaDoctoSalidaEnPatio As String
    Private _AsociaEmbarqueEnPatio As String

    ''' <summary>
    ''' Filled only by SeleccionaProceso from the joined Bodega, Compania and TipoRecepcion tables,
    ''' which is why the matching properties are read-only.
    ''' </summary>
    Private _NombreBodega As String
    Private _NombreCompania As String
    Private _NombreTipoRecepcion As String

#End Region

#Region "Properties"

    ''' <summary>
    ''' Assigning any value, even Nothing, marks the instance as transactional; the value itself is
    ''' not checked here.
    ''' </summary>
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

    Public Property AsignaAndenEnIngreso() As String
        Get
            Return _AsignaAndenEnIngreso
        End Get
        Set(ByVal Value As String)
            _AsignaAndenEnIngreso = Value
        End Set
    End Property

    Public Property AsignaCajonEnIngreso() As String
        Get
            Return _AsignaCajonEnIngreso
        End Get
        Set(ByVal Value As String)
            _AsignaCajonEnIngreso = Value
        End Set
    End Property

    Public Property AsignaAndenEnPatio() As String
        Get
            Return _AsignaAndenEnPatio
        End Get
        Set(ByVal Value As String)
            _AsignaAndenEnPatio = Value
        End Set
    End Property

    Public Property AsignaCajonEnPatio() As String
        Get
            Return _AsignaCajonEnPatio
        End Get
        Set(ByVal Value As String)
            _AsignaCajonEnPatio = Value
        End Set
    End Property

    Public Property AsociaDoctoIngresoEnIngreso() As String
        Get
            Return _AsociaDoctoIngresoEnIngreso
        End Get
        Set(ByVal Value As String)
            _AsociaDoctoIngresoEnIngreso = Value
        End Set
    End Property

    Public Property AsociaDoctoSalidaEnIngreso() As String
        Get
            Return _AsociaDoctoSalidaEnIngreso
        End Get
        Set(ByVal Value As String)
            _AsociaDoctoSalidaEnIngreso = Value
        End Set
    End Property

    Public Property AsociaEmbarqueEnIngreso() As String
        Get
            Return _AsociaEmbarqueEnIngreso
        End Get
        Set(ByVal Value As String)
            _AsociaEmbarqueEnIngreso = Value
        End Set
    End Property

    Public Property AsociaDoctoIngresoEnPatio() As String
        Get
            Return _AsociaDoctoIngresoEnPatio
        End Get
        Set(ByVal Value As String)
            _AsociaDoctoIngresoEnPatio = Value
        End Set
    End Property

    Public Property AsociaDoctoSalidaEnPatio() As String
        Get
            Return _AsociaDoctoSalidaEnPatio
        End Get
        Set(ByVal Value As String)
            _AsociaDoctoSalidaEnPatio = Value
        End Set
    End Property

    Public Property AsociaEmbarqueEnPatio() As String
        Get
            Return _AsociaEmbarqueEnPatio
        End Get
        Set(ByVal Value As String)
            _AsociaEmbarqueEnPatio = Value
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

    Public ReadOnly Property NombreTipoRecepcion() As String
        Get
            Return _NombreTipoRecepcion
        End Get
    End Property

#End Region

#Region "Procedimientos Privados"

    ''' <summary>
    ''' Inserts one row with the three keys as bare numbers and the ten text fields quoted. The
    ''' column list and the VALUES list must stay in the same order, with 13 entries each. Any
    ''' failure the database reports reaches the caller only through db.Err and db.ErrorStr.
    ''' </summary>
    Private Sub _Agrega()
        Dim db As Object, strSQL As String

        db = TipoDB("strConnSQL")
        strSQL = "INSERT INTO ConfiguracionAndenPatio (IDBodega,IDCompania,IDTipoRecepcion,"
        strSQL += " AsignaAndenEnIngreso,AsignaCajonEnIngreso,AsignaAndenEnPatio,AsignaCajonEnPatio,"
        strSQL += " AsociaDoctoIngresoEnIngreso,AsociaDoctoSalidaEnIngreso,AsociaEmbarqueEnIngreso,"
        strSQL += " AsociaDoctoIngresoEnPatio,AsociaDoctoSalidaEnPatio,AsociaEmbarqueEnPatio)"
        strSQL += " VALUES ("
        strSQL += IDBodega.ToString & ","
        strSQL += IDCompania.ToString & ","
        strSQL += IDTipoRecepcion.ToString & ",'"
        ' Doubling each single quote keeps the value inside its literal, so Dock 'A' is written as
        ' 'Dock ''A'''.
        strSQL += Replace(AsignaAndenEnIngreso, "'", "''") & "','"
        strSQL += Replace(AsignaCajonEnIngreso, "'", "''") & "','"
        strSQL += Replace(AsignaAndenEnPatio, "'", "''") & "','"
        strSQL += Replace(AsignaCajonEnPatio, "'", "''") & "','"
        strSQL += Replace(AsociaDoctoIngresoEnIngreso, "'", "''") & "','"
        strSQL += Replace(AsociaDoctoSalidaEnIngreso, "'", "''") & "','"
        strSQL += Replace(AsociaEmbarqueEnIngreso, "'", "''") & "','"
        strSQL += Replace(AsociaDoctoIngresoEnPatio, "'", "''") & "','"
        strSQL += Replace(AsociaDoctoSalidaEnPatio, "'", "''") & "','"
        strSQL += Replace(AsociaEmbarqueEnPatio, "'", "''") & "')"
        ' Every data method uses this branch: with a caller's command the statement runs on that
        ' command, otherwise it is run without one.
        If _EsTransaccion Then
            db.EjecutaDB(strSQL, Comando)
        Else
            db.EjecutaDB(strSQL)
        End If
        ' Overwrites any earlier error state, so callers must check the error after each call, not
        ' only at the end of a sequence.
        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Sub

    ''' <summary>
    ''' Deletes by the full three-part key; nothing here checks how many rows were affected.
    ''' </summary>
    Private Sub _Elimina()
        Dim db As Object, strSQL As String

        db = TipoDB("strConnSQL")
        strSQL = "DELETE FROM ConfiguracionAndenPatio"
        strSQL += " WHERE IDBodega = " & IDBodega.ToString
        strSQL += " AND IDCompania = " & IDCompania.ToString
        strSQL += " AND IDTipoRecepcion = " & IDTipoRecepcion.ToString
        If _EsTransaccion Then
            db.EjecutaDB(strSQL, Comando)
        Else
            db.EjecutaDB(strSQL)
        End If
        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Sub

    ''' <summary>
    ''' Rewrites all ten text fields of the keyed row from the current property values, so load them
    ''' with SeleccionaProceso first when changing only some. The key columns are never updated, so
    ''' moving a configuration to another key needs Elimina and then Agrega.
    ''' </summary>
    Private Sub _Modifica()
        Dim db As Object, strSQL As String

        db = TipoDB("strConnSQL")
        strSQL = "UPDATE ConfiguracionAndenPatio SET "
        strSQL += " AsignaAndenEnIngreso = '" & Replace(AsignaAndenEnIngreso, "'", "''") & "',"
        strSQL += " AsignaCajonEnIngreso = '" & Replace(AsignaCajonEnIngreso, "'", "''") & "',"
        strSQL += " AsignaAndenEnPatio = '" & Replace(AsignaAndenEnPatio, "'", "''") & "',"
        strSQL += " AsignaCajonEnPatio = '" & Replace(AsignaCajonEnPatio, "'", "''") & "',"
        strSQL += " AsociaDoctoIngresoEnIngreso = '" & Replace(AsociaDoctoIngresoEnIngreso, "'", "''") & "',"
        strSQL += " AsociaDoctoSalidaEnIngreso = '" & Replace(AsociaDoctoSalidaEnIngreso, "'", "''") & "',"
        strSQL += " AsociaEmbarqueEnIngreso = '" & Replace(AsociaEmbarqueEnIngreso, "'", "''") & "',"
        strSQL += " AsociaDoctoIngresoEnPatio = '" & Replace(AsociaDoctoIngresoEnPatio, "'", "''") & "',"
        strSQL += " AsociaDoctoSalidaEnPatio = '" & Replace(AsociaDoctoSalidaEnPatio, "'", "''") & "',"
        strSQL += " AsociaEmbarqueEnPatio = '" & Replace(AsociaEmbarqueEnPatio, "'", "''") & "'"
        strSQL += " WHERE IDBodega = " & IDBodega.ToString
        strSQL += " AND IDCompania = " & IDCompania.ToString
        strSQL += " AND IDTipoRecepcion = " & IDTipoRecepcion.ToString
        If _EsTransaccion Then
            db.EjecutaDB(strSQL, Comando)
        Else
            db.EjecutaDB(strSQL)
        End If
        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Sub

    ''' <summary>
    ''' Lists configurations with their bodega, company and reception type names. An IDCompania of
    ''' zero lists all companies, any other value only that company; IDBodega is not used here.
    ''' </summary>
    Private Function _Selecciona() As Data.DataSet
        Dim db As Object, strSQL As String
        Dim dtsResultado As Data.DataSet

        db = TipoDB("strConnSQL")
        strSQL = "SELECT CAP.IDBodega, B.Nombre AS NombreBodega, CAP.IDCompania, C.Nombre AS NombreCompania, CAP.IDTipoRecepcion, TR.Nombre AS NombreTipoRecepcion, "
        strSQL += " CAP.AsignaAndenEnIngreso, CAP.AsignaCajonEnIngreso, CAP.AsignaAndenEnPatio, CAP.AsignaCajonEnPatio, CAP.AsociaDoctoIngresoEnIngreso, "
        strSQL += " CAP.AsociaDoctoSalidaEnIngreso, CAP.AsociaEmbarqueEnIngreso, CAP.AsociaDoctoIngresoEnPatio, CAP.AsociaDoctoSalidaEnPatio, "
        strSQL += " CAP.AsociaEmbarqueEnPatio"
        ' The inner joins through BodegaCompania, Bodega, Compania and TipoRecepcion leave out any
        ' configuration whose bodega and company pair, or whose reception type, has no matching
        ' row. All four queries in this class use these joins.
        strSQL += " FROM ConfiguracionAndenPatio AS CAP INNER JOIN"
        strSQL += " BodegaCompania AS BC ON CAP.IDBodega = BC.IDBodega AND CAP.IDCompania = BC.IDCompania INNER JOIN"
        strSQL += " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        strSQL += " TipoRecepcion AS TR ON CAP.IDTipoRecepcion = TR.IDTipoRecepcion"
        ' An always-true start lets each optional filter below begin with AND.
        strSQL += " WHERE 1 = 1"
        If Not IDCompania = 0 Then
            strSQL += " AND CAP.IDCompania = " & IDCompania.ToString
        End If
        strSQL += _OrdenaPor()
        If _EsTransaccion Then
            dtsResultado = db.SeleccionaDB(strSQL, "ConfiguracionAndenPatio", Comando)
        Else
            dtsResultado = db.SeleccionaDB(strSQL, "ConfiguracionAndenPatio")
        End If
        _Err = db.Err
        _ErrorStr = db.ErrorStr
        Return dtsResultado
    End Function

    ''' <summary>
    ''' Builds the ORDER BY clause from the inherited CampoOrdena and TipoOrdena. It falls back to
    ''' the key order whenever either one is missing or fails the checks below.
    ''' </summary>
    Private Function _OrdenaPor() As String
        Const OrdenDefault As String = " ORDER BY CAP.IDBodega,CAP.IDCompania,CAP.IDTipoRecepcion"
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then Return OrdenDefault
        Dim campo As String = CStr(CampoOrdena).Trim()
        Dim tipo As String = CStr(TipoOrdena).Trim()
        ' Accepts one or more comma-separated names, each optionally bracketed and dotted, such as
        ' CAP.IDBodega, [B].[Nombre]. Spaces inside a name, quotes, semicolons or other symbols
        ' fail the match, and the default order is used.
        Dim patronCampo As String = "^\[?\w+\]?(\.\[?\w+\]?)*(\s*,\s*\[?\w+\]?(\.\[?\w+\]?)*)*$"
        If Not System.Text.RegularExpressions.Regex.IsMatch(campo, patronCampo) Then Return OrdenDefault
        ' The direction must be ASC or DESC in any letter case. For example, desc with
        ' CAP.IDBodega, B.Nombre yields ORDER BY CAP.IDBodega, B.Nombre desc, while DESCENDING
        ' falls back to the default.
        If Not (String.Equals(tipo, "ASC", StringComparison.OrdinalIgnoreCase) OrElse _
                String.Equals(tipo, "DESC", StringComparison.OrdinalIgnoreCase)) Then Return OrdenDefault
        Return " ORDER BY " & campo & " " & tipo
    End Function

    ''' <summary>
    ''' Fetches the rows for the exact three-part key. All three IDs are always in the filter, so a
    ''' zero is looked up as a literal value rather than meaning any.
    ''' </summary>
    Private Function _SeleccionaLlave() As Data.DataSet
        Dim db As Object, strSQL As String
        Dim dtsResultado As Data.DataSet

        db = TipoDB("strConnSQL")
        strSQL = "SELECT CAP.IDBodega, B.Nombre AS NombreBodega, CAP.IDCompania, C.Nombre AS NombreCompania, CAP.IDTipoRecepcion, TR.Nombre AS NombreTipoRecepcion, "
        strSQL += " CAP.AsignaAndenEnIngreso, CAP.AsignaCajonEnIngreso, CAP.AsignaAndenEnPatio, CAP.AsignaCajonEnPatio, CAP.AsociaDoctoIngresoEnIngreso, "
        strSQL += " CAP.AsociaDoctoSalidaEnIngreso, CAP.AsociaEmbarqueEnIngreso, CAP.AsociaDoctoIngresoEnPatio, CAP.AsociaDoctoSalidaEnPatio, "
        strSQL += " CAP.AsociaEmbarqueEnPatio"
        strSQL += " FROM ConfiguracionAndenPatio AS CAP INNER JOIN"
        strSQL += " BodegaCompania AS BC ON CAP.IDBodega = BC.IDBodega AND CAP.IDCompania = BC.IDCompania INNER JOIN"
        strSQL += " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        strSQL += " TipoRecepcion AS TR ON CAP.IDTipoRecepcion = TR.IDTipoRecepcion"
        strSQL += " WHERE CAP.IDBodega = " & IDBodega.ToString
        strSQL += " AND CAP.IDCompania = " & IDCompania.ToString
        strSQL += " AND CAP.IDTipoRecepcion = " & IDTipoRecepcion.ToString
        If _EsTransaccion Then
            dtsResultado = db.SeleccionaDB(strSQL, "ConfiguracionAndenPatio", Comando)
        Else
            dtsResultado = db.SeleccionaDB(strSQL, "ConfiguracionAndenPatio")
        End If
        _Err = db.Err
        _ErrorStr = db.ErrorStr
        Return dtsResultado
    End Function

    ''' <summary>
    ''' Returns the same list as Selecciona, plus one filter on ValorBusca chosen by the inherited
    ''' CampoBusca; a CampoBusca that matches no case adds no filter. The IDCompania filter is added
    ''' first when nonzero, so both apply together.
    ''' </summary>
    Private Function _SeleccionaBusca() As Data.DataSet
        Dim db As Object, strSQL As String
        Dim dtsResultado As Data.DataSet

        db = TipoDB("strConnSQL")
        strSQL = "SELECT CAP.IDBodega, B.Nombre AS NombreBodega, CAP.IDCompania, C.Nombre AS NombreCompania, CAP.IDTipoRecepcion, TR.Nombre AS NombreTipoRecepcion, "
        strSQL += " CAP.AsignaAndenEnIngreso, CAP.AsignaCajonEnIngreso, CAP.AsignaAndenEnPatio, CAP.AsignaCajonEnPatio, CAP.AsociaDoctoIngresoEnIngreso, "
        strSQL += " CAP.AsociaDoctoSalidaEnIngreso, CAP.AsociaEmbarqueEnIngreso, CAP.AsociaDoctoIngresoEnPatio, CAP.AsociaDoctoSalidaEnPatio, "
        strSQL += " CAP.AsociaEmbarqueEnPatio"
        strSQL += " FROM ConfiguracionAndenPatio AS CAP INNER JOIN"
        strSQL += " BodegaCompania AS BC ON CAP.IDBodega = BC.IDBodega AND CAP.IDCompania = BC.IDCompania INNER JOIN"
        strSQL += " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        strSQL += " TipoRecepcion AS TR ON CAP.IDTipoRecepcion = TR.IDTipoRecepcion"
        strSQL += " WHERE 1 = 1"
        If Not IDCompania = 0 Then
            strSQL += " AND CAP.IDCompania = " & IDCompania.ToString
        End If
        Select Case CampoBusca
            ' ID searches compare with a quoted value, so ValorBusca 12 gives CAP.IDBodega = '12'.
            ' Name and text searches are prefix matches, so Nor gives B.Nombre LIKE 'Nor%'.
            Case "IDBodega" : strSQL += " AND CAP.IDBodega = '" & Replace(ValorBusca, "'", "''") & "'"
            Case "Bodega" : strSQL += " AND B.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            ' IDCompania and Compania are accepted here but are not in the ComboBusqueda list, so
            ' they are reached only when CampoBusca is set directly.
            Case "IDCompania" : strSQL += " AND CAP.IDCompania = '" & Replace(ValorBusca, "'", "''") & "'"
            Case "Compania" : strSQL += " AND C.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDTipoRecepcion" : strSQL += " AND CAP.IDTipoRecepcion = '" & Replace(ValorBusca, "'", "''") & "'"
            Case "TipoRecepcion" : strSQL += " AND TR.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "AsignaAndenEnIngreso" : strSQL += " AND CAP.AsignaAndenEnIngreso LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "AsignaCajonEnIngreso" : strSQL += " AND CAP.AsignaCajonEnIngreso LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select
        strSQL += _OrdenaPor()
        If _EsTransaccion Then
            dtsResultado = db.SeleccionaDB(strSQL, "ConfiguracionAndenPatio", Comando)
        Else
            dtsResultado = db.SeleccionaDB(strSQL, "ConfiguracionAndenPatio")
        End If
        _Err = db.Err
        _ErrorStr = db.ErrorStr
        Return dtsResultado
    End Function

    ''' <summary>
    ''' Loads the keyed row into the properties and the read-only names. With no matching row it
    ''' sets _Err and builds a message ending in the key values, so key 3,7,1 ends the message with
    ''' 3,7,1.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim dtsPaso As System.Data.DataSet
        Dim dtbPaso As System.Data.DataTable

        dtsPaso = _SeleccionaLlave()
        ' On a query error dtbPaso stays Nothing, the properties keep their values, and the error
        ' from _SeleccionaLlave is left as it was.
        If Not _Err Then
            dtbPaso = dtsPaso.Tables(0)
            If dtbPaso.Rows.Count > 0 Then
                ' Only the first row is read, and each value is assigned through its property,
                ' converted from the row's Object value.
                IDBodega = dtbPaso.Rows(0)("IDBodega")
                _NombreBodega = dtbPaso.Rows(0)("NombreBodega")
                IDCompania = dtbPaso.Rows(0)("IDCompania")
                _NombreCompania = dtbPaso.Rows(0)("NombreCompania")
                IDTipoRecepcion = dtbPaso.Rows(0)("IDTipoRecepcion")
                _NombreTipoRecepcion = dtbPaso.Rows(0)("NombreTipoRecepcion")
                AsignaAndenEnIngreso = dtbPaso.Rows(0)("AsignaAndenEnIngreso")
                AsignaCajonEnIngreso = dtbPaso.Rows(0)("AsignaCajonEnIngreso")
                AsignaAndenEnPatio = dtbPaso.Rows(0)("AsignaAndenEnPatio")
                AsignaCajonEnPatio = dtbPaso.Rows(0)("AsignaCajonEnPatio")
                AsociaDoctoIngresoEnIngreso = dtbPaso.Rows(0)("AsociaDoctoIngresoEnIngreso")
                AsociaDoctoSalidaEnIngreso = dtbPaso.Rows(0)("AsociaDoctoSalidaEnIngreso")
                AsociaEmbarqueEnIngreso = dtbPaso.Rows(0)("AsociaEmbarqueEnIngreso")
                AsociaDoctoIngresoEnPatio = dtbPaso.Rows(0)("AsociaDoctoIngresoEnPatio")
                AsociaDoctoSalidaEnPatio = dtbPaso.Rows(0)("AsociaDoctoSalidaEnPatio")
                AsociaEmbarqueEnPatio = dtbPaso.Rows(0)("AsociaEmbarqueEnPatio")
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad ConfiguracionAndenPatio para el IDBodega,IDCompania,IDTipoRecepcion "
                _ErrorStr += IDBodega.ToString & "," & IDCompania.ToString & "," & IDTipoRecepcion.ToString
            End If
        End If
        ' Each object is checked separately because dtbPaso is set only when the query succeeded.
        If dtsPaso IsNot Nothing Then dtsPaso.Dispose() : dtsPaso = Nothing
        If dtbPaso IsNot Nothing Then dtbPaso.Dispose() : dtbPaso = Nothing
    End Sub

    ''' <summary>
    ''' Works like Selecciona but also filters by IDBodega, and each ID filter is added only when
    ''' nonzero. With IDBodega 0 and IDCompania 5 only AND CAP.IDCompania = 5 is added, and with
    ''' both at zero every row is listed.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As Data.DataSet
        Dim db As Object
        Dim strSQL As String
        Dim dtsResultado As Data.DataSet

        db = TipoDB("strConnSQL")
        strSQL = "SELECT CAP.IDBodega, B.Nombre AS NombreBodega, CAP.IDCompania, C.Nombre AS NombreCompania, CAP.IDTipoRecepcion, "
        strSQL += " TR.Nombre AS NombreTipoRecepcion, CAP.AsignaAndenEnIngreso, CAP.AsignaCajonEnIngreso, CAP.AsignaAndenEnPatio, CAP.AsignaCajonEnPatio, "
        strSQL += " CAP.AsociaDoctoIngresoEnIngreso, CAP.AsociaDoctoSalidaEnIngreso, CAP.AsociaEmbarqueEnIngreso, CAP.AsociaDoctoIngresoEnPatio, "
        strSQL += " CAP.AsociaDoctoSalidaEnPatio, CAP.AsociaEmbarqueEnPatio"
        strSQL += " FROM ConfiguracionAndenPatio AS CAP INNER JOIN"
        strSQL += " BodegaCompania AS BC ON CAP.IDBodega = BC.IDBodega AND CAP.IDCompania = BC.IDCompania INNER JOIN"
        strSQL += " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        strSQL += " TipoRecepcion AS TR ON CAP.IDTipoRecepcion = TR.IDTipoRecepcion"
        strSQL += " WHERE 1 = 1"
        If Not IDBodega = 0 Then
            strSQL += " AND CAP.IDBodega = " & IDBodega.ToString
        End If
        If Not IDCompania = 0 Then
            strSQL += " AND CAP.IDCompania = " & IDCompania.ToString
        End If
        strSQL += _OrdenaPor()
        If _EsTransaccion Then
            dtsResultado = db.SeleccionaDB(strSQL, "ConfiguracionAndenPatio", Comando)
        Else
            dtsResultado = db.SeleccionaDB(strSQL, "ConfiguracionAndenPatio")
        End If
        _Err = db.Err
        _ErrorStr = db.ErrorStr
        Return dtsResultado
    End Function

    ''' <summary>
    ''' Turns a TipoBusqueda number into the CampoBusca name that _SeleccionaBusca expects: 0 gives
    ''' IDBodega and 5 gives AsignaCajonEnIngreso. Any value outside 0 to 5 returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Select Case Seleccion
            Case TipoBusqueda.IDBodega : Return "IDBodega"
            Case TipoBusqueda.Bodega : Return "Bodega"
            Case TipoBusqueda.IDTipoRecepcion : Return "IDTipoRecepcion"
            Case TipoBusqueda.TipoRecepcion : Return "TipoRecepcion"
            Case TipoBusqueda.AsignaAndenEnIngreso : Return "AsignaAndenEnIngreso"
            Case TipoBusqueda.AsignaCajonEnIngreso : Return "AsignaCajonEnIngreso"
        End Select
        Return Nothing
    End Function

#End Region

#Region "Funciones Publicas"

    ''' <summary>
    ''' The public members only forward to their private versions, so the error state after each
    ''' call is whatever that version left.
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

    Public Function Selecciona() As Data.DataSet
        Return _Selecciona()
    End Function

    Public Function SeleccionaLlave() As Data.DataSet
        Return _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca() As Data.DataSet
        Return _SeleccionaBusca()
    End Function

    Public Function SeleccionaBuscaGeneral() As Data.DataSet
        Return _SeleccionaBuscaGeneral()
    End Function

    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    ''' <summary>
    ''' Passes the six searchable names in the same order as the TipoBusqueda members, so list
    ''' position n and enum value n name the same field. Keep both in step when adding a field.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDBodega,Bodega,IDTipoRecepcion,TipoRecepcion," & _
                       "AsignaAndenEnIngreso,AsignaCajonEnIngreso", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function

#End Region

    ''' <summary>
    ''' Values start at 0 and follow declaration order, which both ComboSeleccion and the
    ''' ComboBusqueda list depend on.
    ''' </summary>
    Private Enum TipoBusqueda
        IDBodega
        Bodega
        IDTipoRecepcion
        TipoRecepcion
        AsignaAndenEnIngreso
        AsignaCajonEnIngreso
    End Enum

End Class
