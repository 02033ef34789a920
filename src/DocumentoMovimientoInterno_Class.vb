' Maps one row of the DocumentoMovimientoInterno table to properties. It builds SQL text to
' insert, update, delete and read that row, plus grouped quantity totals and a per-document line
' listing. Each data method gets a connection object from TipoDB("strConnSQL") and builds a
' statement in which text values have their quotes doubled by _EscapaTexto. It runs the statement
' through EjecutaDB or SeleccionaDB and records that object's Err and ErrorStr in the inherited
' _Err and _ErrorStr. Assigning Comando makes every later statement go through that command. Zero
' numeric IDs, Nothing or empty strings and an unset date all mean "no value": they are written as
' NULL, skipped as filters, and are what SeleccionaProceso restores from NULL columns.
Imports Microsoft.VisualBasic
Imports System.Data

Public Class DocumentoMovimientoInterno_Class

    Inherits EntidadGenerica_Class

#Region "Propiedades"

    ' La variable debe llamarse Comando
    Private _Comando
    ''' <summary>
    ''' Starts False and becomes True on the first assignment to Comando; nothing in the class sets
    ''' it back, so an instance that has been given a command passes it to every later EjecutaDB or
    ''' SeleccionaDB call.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    ''' <summary>
    ''' The setter turns transaction mode on for any assigned value, Nothing included, because the
    ''' flag is set unconditionally.
    ''' </summary>
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal value As Object)
            _Comando = value
            _EsTransaccion = True
        End Set
    End Property

    ''' <summary>
    ''' Key of the document, always written as quoted text and used in the WHERE clause of the
    ''' delete, the updates, the key lookup, the count and the detail listing.
    ''' </summary>
    Private _IDDocumentoMovimientoInterno As String
    Public Property IDDocumentoMovimientoInterno() As String
        Get
            Return _IDDocumentoMovimientoInterno
        End Get
        Set(ByVal Value As String)
            _IDDocumentoMovimientoInterno = Value
        End Set
    End Property

    ''' <summary>
    ''' IDBodega and IDCompania are always written as plain numbers by Agrega and Modifica, 0
    ''' included, but in the queries a value of 0 means "do not filter".
    ''' </summary>
    Private _IDBodega As Long
    Public Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Long)
            _IDBodega = Value
        End Set
    End Property

    Private _IDCompania As Long
    Public Property IDCompania() As Long
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As Long)
            _IDCompania = Value
        End Set
    End Property

    ''' <summary>
    ''' In VB, comparing an Integer to Nothing tests for zero, so IDMotivoAjuste = 0 is written as
    ''' NULL, and a NULL column is read back as 0. IDClaseMotivoAjuste and IDMotivoControlCalidad
    ''' follow the same rule.
    ''' </summary>
    Private _IDMotivoAjuste As Integer
    Public Property IDMotivoAjuste() As Integer
        Get
            Return _IDMotivoAjuste
        End Get
        Set(ByVal Value As Integer)
            _IDMotivoAjuste = Value
        End Set
    End Property

    Private _IDClaseMotivoAjuste As Integer
    Public Property IDClaseMotivoAjuste() As Integer
        Get
            Return _IDClaseMotivoAjuste
        End Get
        Set(ByVal Value As Integer)
            _IDClaseMotivoAjuste = Value
        End Set
    End Property

    ''' <summary>
    ''' VB string comparison treats Nothing and "" as equal, so both are written as NULL for this
    ''' and the other optional text columns.
    ''' </summary>
    Private _IDCentroCosto As String
    Public Property IDCentroCosto() As String
        Get
            Return _IDCentroCosto
        End Get
        Set(ByVal Value As String)
            _IDCentroCosto = Value
        End Set
    End Property

    Private _IDFilial As String
    Public Property IDFilial() As String
        Get
            Return _IDFilial
        End Get
        Set(ByVal Value As String)
            _IDFilial = Value
        End Set
    End Property

    Private _IDMotivoControlCalidad As Integer
    Public Property IDMotivoControlCalidad() As Integer
        Get
            Return _IDMotivoControlCalidad
        End Get
        Set(ByVal Value As Integer)
            _IDMotivoControlCalidad = Value
        End Set
    End Property

    Private _DocumentoReferencia As String
    Public Property DocumentoReferencia() As String
        Get
            Return _DocumentoReferencia
        End Get
        Set(ByVal Value As String)
            _DocumentoReferencia = Value
        End Set
    End Property

    ''' <summary>
    ''' For a Date, Nothing is Date.MinValue; that value is written as NULL, and a NULL column is
    ''' read back as Date.MinValue.
    ''' </summary>
    Private _FechaDocumento As Date
    Public Property FechaDocumento() As Date
        Get
            Return _FechaDocumento
        End Get
        Set(ByVal Value As Date)
            _FechaDocumento = Value
        End Set
    End Property

    Private _Observacion As String
    Public Property Observacion() As String
        Get
            Return _Observacion
        End Get
        Set(ByVal Value As String)
            _Observacion = Value
        End Set
    End Property

    Private _Nota1 As String
    Public Property Nota1() As String
        Get
            Return _Nota1
        End Get
        Set(ByVal Value As String)
            _Nota1 = Value
        End Set
    End Property

    Private _Nota2 As String
    Public Property Nota2() As String
        Get
            Return _Nota2
        End Get
        Set(ByVal Value As String)
            _Nota2 = Value
        End Set
    End Property

    ''' <summary>
    ''' The read-only names are filled only by _SeleccionaProceso from the joined lookup tables;
    ''' they stay Nothing until then and are never written by Agrega or Modifica.
    ''' </summary>
    Private _NombreBodega As String
    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property

    Private _NombreCompania As String
    Public ReadOnly Property NombreCompania() As String
        Get
            Return _NombreCompania
        End Get
    End Property

    Private _NombreMotivoAjuste As String
    Public ReadOnly Property NombreMotivoAjuste() As String
        Get
            Return _NombreMotivoAjuste
        End Get
    End Property

    ''' <summary>
    ''' Filled by _SeleccionaProceso along with the other names, but no property exposes it.
    ''' </summary>
    Private _NombreClaseMotivoAjuste As String

    Private _NombreCentroCosto As String

    Private _NombreFilial As String

    Private _NombreMotivoControlCalidad As String
    Public ReadOnly Property NombreMotivoControlCalidad() As String
        Get
            Return _NombreMotivoControlCalidad
        End Get
    End Property

    ''' <summary>
    ''' IDProducto, the product classification IDs, IDLineaVenta and IDUsuario are not columns of
    ''' this table; they act only as optional filters in the totals query, each applied when
    ''' non-empty or non-zero.
    ''' </summary>
    Private _IDProducto As String
    Public Property IDProducto() As String
        Get
            Return _IDProducto
        End Get
        Set(ByVal Value As String)
            _IDProducto = Value
        End Set
    End Property

    Private _IDTipoProducto As Integer
    Public Property IDTipoProducto() As Integer
        Get
            Return _IDTipoProducto
        End Get
        Set(ByVal Value As Integer)
            _IDTipoProducto = Value
        End Set
    End Property

    Private _IDDivisionProducto As Integer
    Public Property IDDivisionProducto() As Integer
        Get
            Return _IDDivisionProducto
        End Get
        Set(ByVal Value As Integer)
            _IDDivisionProducto = Value
        End Set
    End Property

    Private _IDGrupoProducto As Integer
    Public Property IDGrupoProducto() As Integer
        Get
            Return _IDGrupoProducto
        End Get
        Set(ByVal Value As Integer)
            _IDGrupoProducto = Value
        End Set
    End Property

    Private _IDFamiliaProducto As Integer
    Public Property IDFamiliaProducto() As Integer
        Get
            Return _IDFamiliaProducto
        End Get
        Set(ByVal Value As Integer)
            _IDFamiliaProducto = Value
        End Set
    End Property

    Private _IDLineaVenta As Integer
    Public Property IDLineaVenta() As Integer
        Get
            Return _IDLineaVenta
        End Get
        Set(ByVal Value As Integer)
            _IDLineaVenta = Value
        End Set
    End Property

    Private _IDUsuario As String
    Public Property IDUsuario() As String
        Get
            Return _IDUsuario
        End Get
        Set(ByVal Value As String)
            _IDUsuario = Value
        End Set
    End Property

    ''' <summary>
    ''' Inclusive lower bound for the totals query; setting either date also switches the totals
    ''' source from the view to the table function.
    ''' </summary>
    Private _FechaInicial As Date
    Public Property FechaInicial() As Date
        Get
            Return _FechaInicial
        End Get
        Set(ByVal Value As Date)
            _FechaInicial = Value
        End Set
    End Property

    ''' <summary>
    ''' Exclusive upper bound: documents dated exactly at FechaFinal are left out.
    ''' </summary>
    Private _FechaFinal As Date
    Public Property FechaFinal() As Date
        Get
            Return _FechaFinal
        End Get
        Set(ByVal Value As Date)
            _FechaFinal = Value
        End Set
    End Property
#End Region

#Region "Declaraciones Procedimientos Generales"

    ''' <summary>
    ''' Its members are the same eight names, in the same order, as the field list that
    ''' ComboBusqueda passes.
    ''' </summary>
    Private Enum TipoBusqueda
        IDDocumentoMovimientoInterno
        IDBodega
        Bodega
        IDMotivoAjuste
        MotivoAjuste
        IDMotivoControlCalidad
        MotivoControlCalidad
        DocumentoReferencia
    End Enum

    ''' <summary>
    ''' Selects a partial update in _CreaCadenaModificacion; its single member rewrites only the
    ''' DocumentoReferencia column.
    ''' </summary>
    Public Enum TipoModificacion
        DocumentoReferencia
    End Enum

#End Region

#Region "Delegados"

#End Region

#Region "Eventos"

#End Region

#Region "Procedimientos"

    ''' <summary>
    ''' Builds one INSERT that names thirteen columns in a fixed order; the VALUES list below must
    ''' follow exactly that order, one entry per column.
    ''' </summary>
    Private Sub _Agrega()

        Dim strConn As Object
        Dim strSQL As String
        Dim arParameters() As Object
        Dim arEsParam() As Boolean

        strConn = TipoDB("strConnSQL")

        strSQL = "INSERT INTO DocumentoMovimientoInterno (IDDocumentoMovimientoInterno,IDBodega,IDCompania,"
        strSQL = strSQL & " IDMotivoAjuste,IDClaseMotivoAjuste,IDCentroCosto,IDFilial,IDMotivoControlCalidad,DocumentoReferencia,FechaDocumento,"
        strSQL = strSQL & " Observacion,Nota1,Nota2)"
        strSQL = strSQL & " VALUES ('"
        ' IDDocumentoMovimientoInterno must be set, because calling ToString on Nothing throws
        ' before any SQL runs; unlike the optional columns, the key never becomes NULL.
        strSQL = strSQL & _EscapaTexto(IDDocumentoMovimientoInterno.ToString) & "',"
        strSQL = strSQL & IDBodega.ToString & ","
        strSQL = strSQL & IDCompania.ToString & ","
        ' IIf evaluates both branches before choosing, so ToString and _EscapaTexto run even when
        ' NULL is chosen; _EscapaTexto copes with Nothing by returning Nothing. Example:
        ' IDMotivoAjuste = 0 appends "NULL,", and 7 appends "7,".
        strSQL = strSQL & IIf(IDMotivoAjuste = Nothing, "NULL", IDMotivoAjuste.ToString) & ","
        strSQL = strSQL & IIf(IDClaseMotivoAjuste = Nothing, "NULL", IDClaseMotivoAjuste.ToString) & ","
        strSQL = strSQL & IIf(IDCentroCosto = Nothing, "NULL", "'" & _EscapaTexto(IDCentroCosto) & "'") & ","
        strSQL = strSQL & IIf(IDFilial = Nothing, "NULL", "'" & _EscapaTexto(IDFilial) & "'") & ","
        strSQL = strSQL & IIf(IDMotivoControlCalidad = Nothing, "NULL", IDMotivoControlCalidad.ToString) & ","
        strSQL = strSQL & IIf(DocumentoReferencia = Nothing, "NULL", "'" & _EscapaTexto(DocumentoReferencia) & "'") & ","
        ' FormateaFecha is called even for Date.MinValue, because IIf evaluates both branches, and
        ' its result is then discarded. Its output is inserted without the quotes that the text
        ' columns get.
        strSQL = strSQL & IIf(FechaDocumento = Nothing, "NULL", FormateaFecha(FechaDocumento)) & ","
        strSQL = strSQL & IIf(Observacion = Nothing, "NULL", "'" & _EscapaTexto(Observacion) & "'") & ","
        strSQL = strSQL & IIf(Nota1 = Nothing, "NULL", "'" & _EscapaTexto(Nota1) & "'") & ","
        strSQL = strSQL & IIf(Nota2 = Nothing, "NULL", "'" & _EscapaTexto(Nota2) & "'") & ")"

        ' The same branch appears in every data method: with a command assigned, the statement
        ' runs through it; otherwise it runs on its own.
        If _EsTransaccion Then
            strConn.EjecutaDB(strSQL, Comando)
        Else
            strConn.EjecutaDB(strSQL)
        End If

        ' Errors are not raised here. _Err and _ErrorStr are overwritten on every call, so callers
        ' must check them right after Agrega.
        _Err = strConn.Err
        _ErrorStr = strConn.ErrorStr

    End Sub

    ''' <summary>
    ''' Deletes by key only; no other property is consulted.
    ''' </summary>
    Private Sub _Elimina()

        Dim strConn As Object
        Dim strSQL As String
        Dim arParameters() As Object
        Dim arEsParam() As Boolean

        strConn = TipoDB("strConnSQL")

        strSQL = "DELETE FROM DocumentoMovimientoInterno"
        strSQL = strSQL & " WHERE IDDocumentoMovimientoInterno = '" & _EscapaTexto(IDDocumentoMovimientoInterno.ToString) & "'"

        If _EsTransaccion Then
            strConn.EjecutaDB(strSQL, Comando)
        Else
            strConn.EjecutaDB(strSQL)
        End If

        _Err = strConn.Err
        _ErrorStr = strConn.ErrorStr

    End Sub

    ''' <summary>
    ''' Overwrites every non-key column with the current property values. A caller changing one
    ''' field should first load the row with SeleccionaProceso; otherwise unset properties replace
    ''' the stored values with NULL, or with 0 for IDBodega and IDCompania.
    ''' </summary>
    Private Sub _Modifica()

        Dim strConn As Object
        Dim strSQL As String
        Dim arParameters() As Object
        Dim arEsParam() As Boolean

        strConn = TipoDB("strConnSQL")

        strSQL = "UPDATE DocumentoMovimientoInterno SET "
        strSQL = strSQL & " IDBodega = " & IDBodega.ToString & ","
        strSQL = strSQL & " IDCompania = " & IDCompania.ToString & ","
        strSQL = strSQL & " IDMotivoAjuste = " & IIf(IDMotivoAjuste = Nothing, "NULL", IDMotivoAjuste.ToString) & ","
        strSQL = strSQL & " IDClaseMotivoAjuste = " & IIf(IDClaseMotivoAjuste = Nothing, "NULL", IDClaseMotivoAjuste.ToString) & ","
        strSQL = strSQL & " IDCentroCosto = " & IIf(IDCentroCosto = Nothing, "NULL", "'" & _EscapaTexto(IDCentroCosto) & "'") & ","
        strSQL = strSQL & " IDFilial = " & IIf(IDFilial = Nothing, "NULL", "'" & _EscapaTexto(IDFilial) & "'") & ","
        strSQL = strSQL & " IDMotivoControlCalidad = " & IIf(IDMotivoControlCalidad = Nothing, "NULL", IDMotivoControlCalidad.ToString) & ","
        strSQL = strSQL & " DocumentoReferencia = " & IIf(DocumentoReferencia = Nothing, "NULL", "'" & _EscapaTexto(DocumentoReferencia) & "'") & ","
        strSQL = strSQL & " FechaDocumento = " & IIf(FechaDocumento = Nothing, "NULL", FormateaFecha(FechaDocumento)) & ","
        strSQL = strSQL & " Observacion = " & IIf(Observacion = Nothing, "NULL", "'" & _EscapaTexto(Observacion) & "'") & ","
        strSQL = strSQL & " Nota1 = " & IIf(Nota1 = Nothing, "NULL", "'" & _EscapaTexto(Nota1) & "'") & ","
        ' The last SET item has no trailing comma, and the WHERE clause follows directly.
        strSQL = strSQL & " Nota2 = " & IIf(Nota2 = Nothing, "NULL", "'" & _EscapaTexto(Nota2) & "'")
        strSQL = strSQL & " WHERE IDDocumentoMovimientoInterno = '" & _EscapaTexto(IDDocumentoMovimientoInterno.ToString) & "'"

        If _EsTransaccion Then
            strConn.EjecutaDB(strSQL, Comando)
        Else
            strConn.EjecutaDB(strSQL)
        End If

        _Err = strConn.Err
        _ErrorStr = strConn.ErrorStr

    End Sub
    ''' <summary>
    ''' Builds a partial UPDATE. Only the DocumentoReferencia case appends SET and WHERE text.
    ''' Unlike _Modifica there is no NULL branch here, so a Nothing value concatenates as empty
    ''' quoted text.
    ''' </summary>
    Private Function _CreaCadenaModificacion(ByVal TipoModificacion As TipoModificacion) As String
        Dim strSQL As String = "UPDATE DocumentoMovimientoInterno SET "

        Select Case TipoModificacion
            Case TipoModificacion.DocumentoReferencia
                strSQL = strSQL & " DocumentoReferencia = '" & _EscapaTexto(DocumentoReferencia) & "'"
                strSQL = strSQL & " WHERE IDDocumentoMovimientoInterno = '" & _EscapaTexto(IDDocumentoMovimientoInterno) & "'"
        End Select

        Return strSQL
    End Function
    ''' <summary>
    ''' strSql starts as Nothing; += with Nothing yields just the right-hand operand, so strSql ends
    ''' up holding exactly the built statement.
    ''' </summary>
    Private Sub _Modifica(ByVal TipoModificacion As TipoModificacion)

        Dim strConn As Object
        Dim strSql As String
        Dim arParameters() As Object
        Dim arEsParam() As Boolean

        strConn = TipoDB("strConnSQL")

        strSql += _CreaCadenaModificacion(TipoModificacion)

        If _EsTransaccion Then
            strConn.EjecutaDB(strSql, Comando)
        Else
            strConn.EjecutaDB(strSql)
        End If

        _Err = strConn.Err
        _ErrorStr = strConn.ErrorStr

    End Sub

    ''' <summary>
    ''' Lists documents with the names of their lookup rows, optionally for a single company.
    ''' </summary>
    Private Function _Selecciona() As DataSet

        Dim strConn As Object
        Dim strSQL As String
        Dim cadOuter As String
        Dim objDS As DataSet
        Dim arParameters() As Object
        Dim arEsParam() As Boolean

        strConn = TipoDB("strConnSQL")
        cadOuter = CadenaOuter()

        strSQL = "SELECT DI.IDDocumentoMovimientoInterno, DI.IDBodega, B.Nombre AS NombreBodega, DI.IDCompania, C.Nombre AS NombreCompania, DI.IDMotivoAjuste, "
        strSQL = strSQL & " MA.Nombre AS NombreMotivoAjuste, DI.IDClaseMotivoAjuste, CMA.Nombre AS NombreClaseMotivoAjuste, DI.IDCentroCosto, CC.Nombre AS NombreCentroCosto, "
        strSQL = strSQL & " DI.IDFilial, F.Nombre AS NombreFilial, DI.IDMotivoControlCalidad, MC.Nombre AS NombreMotivoControlCalidad, DI.DocumentoReferencia, DI.FechaDocumento, "
        strSQL = strSQL & " DI.Observacion, DI.Nota1, DI.Nota2"
        ' The INNER JOINs drop documents whose warehouse or company has no matching row. The LEFT
        ' OUTER JOINs keep documents whose optional references are NULL or unmatched and return
        ' NULL names for them.
        strSQL = strSQL & " FROM DocumentoMovimientoInterno AS DI INNER JOIN"
        strSQL = strSQL & " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
        strSQL = strSQL & " Compania AS C ON DI.IDCompania = C.IDCompania LEFT OUTER JOIN"
        strSQL = strSQL & " MotivoAjuste AS MA ON DI.IDMotivoAjuste = MA.IDMotivoAjuste LEFT OUTER JOIN"
        strSQL = strSQL & " ClaseMotivoAjuste AS CMA ON DI.IDClaseMotivoAjuste = CMA.IDClaseMotivoAjuste LEFT OUTER JOIN"
        strSQL = strSQL & " CentroCosto AS CC ON DI.IDCentroCosto = CC.IDCentroCosto LEFT OUTER JOIN"
        strSQL = strSQL & " Filial AS F ON DI.IDFilial = F.IDFilial LEFT OUTER JOIN"
        strSQL = strSQL & " MotivoControlCalidad AS MC ON DI.IDMotivoControlCalidad = MC.IDMotivoControlCalidad"
        ' The constant true condition lets each optional filter begin with AND.
        strSQL = strSQL & " WHERE 1 = 1"

        ' IDCompania = 0 adds no filter, so documents of all companies are returned.
        If IDCompania <> Nothing Then
            strSQL = strSQL & " AND DI.IDCompania = " & IDCompania.ToString
        End If

        ' _CadenaOrdena is appended unconditionally here, so CampoOrdena must name at least one
        ' column before Selecciona is called.
        strSQL = strSQL & _CadenaOrdena()

        If _EsTransaccion Then
            objDS = strConn.SeleccionaDB(strSQL, "DocumentoMovimientoInterno", Comando)
        Else
            objDS = strConn.SeleccionaDB(strSQL, "DocumentoMovimientoInterno")
        End If

        _Err = strConn.Err
        _ErrorStr = strConn.ErrorStr

        Return objDS

    End Function

#Region "SeleccionaTotalDoctos"
    ''' <summary>
    ''' The first five values pick a grouping for the quantity totals; the last picks the line
    ''' listing for one document. Values reach _Selecciona as Integer and are converted back when
    ''' dispatched.
    ''' </summary>
    Public Enum OpcionConsulta
        SeleccionaTotalDoctosAgrupadoDocto
        SeleccionaTotalDoctosAgrupadoMotivoAjuste
        SeleccionaTotalDoctosAgrupadoMotivoControlCalidad
        SeleccionaTotalDoctosAgrupadoMotivoAjusteUsuario
        SeleccionaTotalDoctosAgrupadoMotivoControlCalidadUsuario
        SeleccionaDoctoDetMovtoInterno
    End Enum
    ''' <summary>
    ''' Each GROUP BY list must contain exactly the non-aggregated, non-NULL columns of the matching
    ''' projection in _CreaProyeccionDoctos; adding a column to one means adding it to the other.
    ''' For the detail option no case matches, so Nothing is returned.
    ''' </summary>
    Private Function _CreaAgrupadoDoctos(ByVal OpcionConsulta As OpcionConsulta) As String
        Dim strSQL As String
        Select Case OpcionConsulta
            Case OpcionConsulta.SeleccionaTotalDoctosAgrupadoDocto
                strSQL += " GROUP BY DMI.IDDocumentoMovimientoInterno, DMI.DocumentoReferencia, DMI.IDMotivoAjuste, DMI.MotivoAjuste,"
                strSQL += " DMI.IDMotivoControlCalidad, DMI.MotivoControlCalidad, DMI.IDProducto, DMI.NombreProducto,"
                strSQL += " DMI.IDUsuario, DMI.NombreUsuario, DMI.FechaDocumento, DMI.Observacion, DMI.Movimiento"
            ' Grouping by motive merges documents and users: one row per motive, product, date and
            ' Movimiento, with Cantidad summed across them.
            Case OpcionConsulta.SeleccionaTotalDoctosAgrupadoMotivoAjuste
                strSQL += " GROUP BY DMI.IDMotivoAjuste, DMI.MotivoAjuste,"
                strSQL += " DMI.IDProducto, DMI.NombreProducto, DMI.FechaDocumento, DMI.Movimiento"
            Case OpcionConsulta.SeleccionaTotalDoctosAgrupadoMotivoControlCalidad
                strSQL += " GROUP BY DMI.IDMotivoControlCalidad, DMI.MotivoControlCalidad,"
                strSQL += " DMI.IDProducto, DMI.NombreProducto, DMI.FechaDocumento, DMI.Movimiento"
            Case OpcionConsulta.SeleccionaTotalDoctosAgrupadoMotivoAjusteUsuario
                strSQL += " GROUP BY DMI.IDMotivoAjuste, DMI.MotivoAjuste, "
                strSQL += " DMI.IDProducto, DMI.NombreProducto, DMI.IDUsuario, DMI.NombreUsuario, DMI.FechaDocumento, DMI.Movimiento"
            Case OpcionConsulta.SeleccionaTotalDoctosAgrupadoMotivoControlCalidadUsuario
                strSQL += " GROUP BY DMI.IDMotivoControlCalidad, DMI.MotivoControlCalidad,"
                strSQL += " DMI.IDProducto, DMI.NombreProducto, DMI.IDUsuario, DMI.NombreUsuario, DMI.FechaDocumento, DMI.Movimiento"
        End Select
        Return strSQL
    End Function
    ''' <summary>
    ''' The motive groupings exclude rows whose motive is NULL, so the totals contain no NULL-motive
    ''' group; the per-document grouping adds no condition.
    ''' </summary>
    Private Function _CreaCondicionDoctos(ByVal OpcionConsulta As OpcionConsulta) As String
        Dim strSQL As String
        Select Case OpcionConsulta
            Case OpcionConsulta.SeleccionaTotalDoctosAgrupadoMotivoAjuste
                strSQL += " AND DMI.IDMotivoAjuste IS NOT NULL"
            Case OpcionConsulta.SeleccionaTotalDoctosAgrupadoMotivoControlCalidad
                strSQL += " AND DMI.IDMotivoControlCalidad IS NOT NULL"
            Case OpcionConsulta.SeleccionaTotalDoctosAgrupadoMotivoAjusteUsuario
                strSQL += " AND DMI.IDMotivoAjuste IS NOT NULL"
            Case OpcionConsulta.SeleccionaTotalDoctosAgrupadoMotivoControlCalidadUsuario
                strSQL += " AND DMI.IDMotivoControlCalidad IS NOT NULL"
            Case OpcionConsulta.SeleccionaTotalDoctosAgrupadoDocto
        End Select
        Return strSQL
    End Function
    ''' <summary>
    ''' Every case yields the same fourteen columns in the same order, with NULL in place of the
    ''' columns that are not grouped, so the returned table has one shape whatever the grouping.
    ''' SUM(DMI.Cantidad) is the only aggregate.
    ''' </summary>
    Private Function _CreaProyeccionDoctos(ByVal OpcionConsulta As OpcionConsulta) As String
        Dim strSQL As String
        Select Case OpcionConsulta
            Case OpcionConsulta.SeleccionaTotalDoctosAgrupadoDocto
                strSQL += "SELECT DMI.IDDocumentoMovimientoInterno, DMI.DocumentoReferencia, DMI.IDMotivoAjuste, DMI.MotivoAjuste,"
                strSQL += " DMI.IDMotivoControlCalidad, DMI.MotivoControlCalidad, DMI.IDProducto, DMI.NombreProducto,"
                strSQL += " DMI.IDUsuario, DMI.NombreUsuario, SUM(DMI.Cantidad) AS Cantidad, DMI.FechaDocumento, DMI.Observacion, DMI.Movimiento"
            Case OpcionConsulta.SeleccionaTotalDoctosAgrupadoMotivoAjuste
                ' Example: two documents with motive 3, product P, the same date and the same
                ' Movimiento, with quantities 5 and 2, give one row with IDMotivoAjuste 3 and
                ' Cantidad 7, and NULL document and user columns.
                strSQL += "SELECT NULL AS IDDocumentoMovimientoInterno, NULL AS DocumentoReferencia, DMI.IDMotivoAjuste, DMI.MotivoAjuste,"
                strSQL += " NULL AS IDMotivoControlCalidad, NULL AS MotivoControlCalidad, DMI.IDProducto, DMI.NombreProducto,"
                strSQL += " NULL AS IDUsuario, NULL AS NombreUsuario, SUM(DMI.Cantidad) AS Cantidad, DMI.FechaDocumento, NULL AS Observacion, DMI.Movimiento"
            Case OpcionConsulta.SeleccionaTotalDoctosAgrupadoMotivoControlCalidad
                strSQL += "SELECT NULL AS IDDocumentoMovimientoInterno, NULL AS DocumentoReferencia, NULL AS IDMotivoAjuste, NULL AS MotivoAjuste,"
                strSQL += " DMI.IDMotivoControlCalidad, DMI.MotivoControlCalidad, DMI.IDProducto, DMI.NombreProducto,"
                strSQL += " NULL AS IDUsuario, NULL AS NombreUsuario, SUM(DMI.Cantidad) AS Cantidad, DMI.FechaDocumento, NULL AS Observacion, DMI.Movimiento"
            Case OpcionConsulta.SeleccionaTotalDoctosAgrupadoMotivoAjusteUsuario
                strSQL += "SELECT NULL AS IDDocumentoMovimientoInterno, NULL AS DocumentoReferencia, DMI.IDMotivoAjuste, DMI.MotivoAjuste,"
                strSQL += " NULL IDMotivoControlCalidad, NULL AS MotivoControlCalidad, DMI.IDProducto, DMI.NombreProducto,"
                strSQL += " DMI.IDUsuario, DMI.NombreUsuario, SUM(DMI.Cantidad) AS Cantidad, DMI.FechaDocumento, NULL AS Observacion, DMI.Movimiento"
            Case OpcionConsulta.SeleccionaTotalDoctosAgrupadoMotivoControlCalidadUsuario
                strSQL += "SELECT NULL AS IDDocumentoMovimientoInterno, NULL AS DocumentoReferencia, NULL AS IDMotivoAjuste, NULL AS MotivoAjuste,"
                strSQL += " DMI.IDMotivoControlCalidad, DMI.MotivoControlCalidad, DMI.IDProducto, DMI.NombreProducto,"
                strSQL += " DMI.IDUsuario, DMI.NombreUsuario, SUM(DMI.Cantidad) AS Cantidad, DMI.FechaDocumento, NULL AS Observacion, DMI.Movimiento"
        End Select
        Return strSQL
    End Function
    ''' <summary>
    ''' Assembles projection, source, WHERE, filters, GROUP BY and ORDER BY in that order, which SQL
    ''' requires; the filters must stay between WHERE 1=1 and the grouping.
    ''' </summary>
    Private Function _CreaCadenaTotalDoctos(ByVal OpcionConsulta As OpcionConsulta, ByVal cadOuter As String) As String
        Dim strSQL As String = _CreaProyeccionDoctos(OpcionConsulta)

        ' With both dates unset the view is used. Otherwise the function receives both dates even
        ' when only one is set, in which case the unset one is passed as the formatted
        ' Date.MinValue. The function's rows are also filtered by the date conditions below.
        If FechaInicial = Nothing And FechaFinal = Nothing Then
            strSQL += " FROM vDoctoMovtoInternoAgrupadoDocto AS DMI"
        Else
            strSQL += " FROM fDoctoMovtoInternoAgrupadoDocto("
            strSQL += FormateaFecha(FechaInicial) & "," & FormateaFecha(FechaFinal) & ") AS DMI"
        End If

        strSQL += " WHERE 1=1"
        strSQL += _CreaCondicionDoctos(OpcionConsulta)

        ' Each filter is added only for a non-zero or non-empty value, so 0 or "" can never be
        ' used as a filter value.
        If IDBodega <> Nothing Then
            strSQL += " AND DMI.IDBodega = " & IDBodega.ToString
        End If
        If IDCompania <> Nothing Then
            strSQL += " AND DMI.IDCompania = " & IDCompania.ToString
        End If
        If IDDocumentoMovimientoInterno <> Nothing Then
            strSQL += " AND DMI.IDDocumentoMovimientoInterno = '" & _EscapaTexto(IDDocumentoMovimientoInterno) & "'"
        End If
        If IDMotivoAjuste <> Nothing Then
            strSQL += " AND DMI.IDMotivoAjuste = " & IDMotivoAjuste.ToString
        End If
        If IDMotivoControlCalidad <> Nothing Then
            strSQL += " AND DMI.IDMotivoControlCalidad = " & IDMotivoControlCalidad.ToString
        End If
        If IDProducto <> Nothing Then
            strSQL += " AND DMI.IDProducto = '" & _EscapaTexto(IDProducto) & "'"
        End If
        If IDUsuario <> Nothing Then
            strSQL += " AND DMI.IDUsuario = '" & _EscapaTexto(IDUsuario) & "'"
        End If
        ' Example: FechaInicial = day D and FechaFinal = day D+7 keep documents dated from D
        ' inclusive up to, but not including, D+7.
        If FechaInicial <> Nothing Then
            strSQL += " AND DMI.FechaDocumento >= " & FormateaFecha(FechaInicial)
        End If
        If FechaFinal <> Nothing Then
            strSQL += " AND DMI.FechaDocumento < " & FormateaFecha(FechaFinal)
        End If
        If IDTipoProducto <> Nothing Then
            strSQL += " AND DMI.IDTipoProducto = " & IDTipoProducto.ToString
        End If
        If IDDivisionProducto <> Nothing Then
            strSQL += " AND DMI.IDDivisionProducto = " & IDDivisionProducto.ToString
        End If
        If IDGrupoProducto <> Nothing Then
            strSQL += " AND DMI.IDGrupoProducto = " & IDGrupoProducto.ToString
        End If
        If IDFamiliaProducto <> Nothing Then
            strSQL += " AND DMI.IDFamiliaProducto = " & IDFamiliaProducto.ToString
        End If
        If IDLineaVenta <> Nothing Then
            strSQL += " AND DMI.IDLineaVenta = " & IDLineaVenta.ToString
        End If
        ' GROUP BY must come after every WHERE filter and before ORDER BY.
        strSQL += _CreaAgrupadoDoctos(OpcionConsulta)

        ' Falls back to ordering by the document key (by date for the reason groupings, which do not
        ' group by the key) when no sort is given, so _CadenaOrdena never runs without a column.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL += IIf(OpcionConsulta = OpcionConsulta.SeleccionaTotalDoctosAgrupadoDocto, " ORDER BY DMI.IDDocumentoMovimientoInterno", " ORDER BY DMI.FechaDocumento")
        Else
            ' Grouping happens before ordering, so the columns in CampoOrdena must appear in the
            ' grouped output.
            strSQL = strSQL & _CadenaOrdena()
        End If
        Return strSQL
    End Function
#End Region
#Region "SeleccionaDoctoDetMovtoInterno"
    ''' <summary>
    ''' Joins the header with the lines for this key from both HistTransConjunto and TransConjunto,
    ''' combined with UNION, which also removes rows identical in both tables. The header columns
    ''' repeat on each line row. Because of the INNER JOIN, a document with no lines returns no
    ''' rows. All rows share the key, so the fixed ORDER BY leaves line order to the database and
    ''' ignores CampoOrdena.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaDoctoDetMovtoInterno() As String
        Dim strSQL As String
        strSQL = "SELECT DMI.IDDocumentoMovimientoInterno, DMI.IDBodega, DMI.IDCompania, DMI.DocumentoReferencia, DMI.IDMotivoAjuste, " & _
                        " DMI.IDClaseMotivoAjuste, DMI.IDCentroCosto, DMI.IDFilial, DMI.IDMotivoControlCalidad, DMI.FechaDocumento, DMI.Observacion, DMI.Nota1, DMI.Nota2, " & _
                        " TC.IDProducto, TC.IDEstadoCalidad, TC.IDTipoTransaccion, TC.Cantidad, TC.FechaHora, TC.LoteProveedor, TC.LoteFabricante, TC.FechaCaducidad" & _
                        " FROM DocumentoMovimientoInterno AS DMI INNER JOIN" & _
                                    " (SELECT IDDocumentoMovimientoInterno, IDProducto, IDEstadoCalidad, IDTipoTransaccion, Cantidad, FechaHora, LoteProveedor, LoteFabricante, FechaCaducidad" & _
                                        " FROM HistTransConjunto" & _
                                        " WHERE IDDocumentoMovimientoInterno = '" & _EscapaTexto(IDDocumentoMovimientoInterno) & "'" & _
                                        " UNION" & _
                                    "  SELECT IDDocumentoMovimientoInterno, IDProducto, IDEstadoCalidad, IDTipoTransaccion, Cantidad, FechaHora, LoteProveedor, LoteFabricante, FechaCaducidad" & _
                                        " FROM TransConjunto" & _
                                        " WHERE IDDocumentoMovimientoInterno = '" & _EscapaTexto(IDDocumentoMovimientoInterno) & "') AS TC ON DMI.IDDocumentoMovimientoInterno = TC.IDDocumentoMovimientoInterno" & _
                        " WHERE DMI.IDDocumentoMovimientoInterno = '" & _EscapaTexto(IDDocumentoMovimientoInterno) & "'" & _
                        " ORDER BY DMI.IDDocumentoMovimientoInterno"
        Return strSQL
    End Function

#End Region
#Region "Selecciona"
    ''' <summary>
    ''' Routes the option to its statement builder; cadOuter is only passed along. An option outside
    ''' the enum leaves the result as Nothing.
    ''' </summary>
    Private Function _CreaCondicion(ByVal OpcionConsulta As OpcionConsulta, ByVal cadOuter As String) As String
        Dim strSQL As String
        Select Case OpcionConsulta
            Case OpcionConsulta.SeleccionaTotalDoctosAgrupadoDocto, OpcionConsulta.SeleccionaTotalDoctosAgrupadoMotivoControlCalidad, _
                OpcionConsulta.SeleccionaTotalDoctosAgrupadoMotivoAjuste, OpcionConsulta.SeleccionaTotalDoctosAgrupadoMotivoControlCalidadUsuario, _
                OpcionConsulta.SeleccionaTotalDoctosAgrupadoMotivoAjusteUsuario
                strSQL = _CreaCadenaTotalDoctos(OpcionConsulta, cadOuter)
            Case OpcionConsulta.SeleccionaDoctoDetMovtoInterno
                strSQL = _CreaCadenaSeleccionaDoctoDetMovtoInterno()
        End Select

        Return strSQL
    End Function
    ''' <summary>
    ''' The DataSet table is named DocumentoIngreso here, not DocumentoMovimientoInterno as in the
    ''' other queries, so callers that index tables by name must use this name.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As Integer) As DataSet
        Dim strConn As Object = TipoDB("strConnSQL")
        Dim cadOuter As String = CadenaOuter()
        Dim strSQL As String
        strSQL += _CreaCondicion(OpcionConsulta, cadOuter)

        Dim objDS As DataSet

        If _EsTransaccion Then
            objDS = strConn.SeleccionaDB(strSQL, "DocumentoIngreso", Comando)
        Else
            objDS = strConn.SeleccionaDB(strSQL, "DocumentoIngreso")
        End If
        _Err = strConn.Err
        _ErrorStr = strConn.ErrorStr
        Return objDS
    End Function
#End Region
#Region "SeleccionaLlave"
    ''' <summary>
    ''' Returns the same columns as _Selecciona for a single key, without the company filter. These
    ''' are exactly the column names that _SeleccionaProceso reads.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet

        Dim strConn As Object
        Dim strSQL As String
        Dim cadOuter As String
        Dim objDS As DataSet

        strConn = TipoDB("strConnSQL")
        cadOuter = CadenaOuter()

        strSQL = "SELECT DI.IDDocumentoMovimientoInterno, DI.IDBodega, B.Nombre AS NombreBodega, DI.IDCompania, C.Nombre AS NombreCompania, DI.IDMotivoAjuste, "
        strSQL = strSQL & " MA.Nombre AS NombreMotivoAjuste, DI.IDClaseMotivoAjuste, CMA.Nombre AS NombreClaseMotivoAjuste, DI.IDCentroCosto, CC.Nombre AS NombreCentroCosto, "
        strSQL = strSQL & " DI.IDFilial, F.Nombre AS NombreFilial, DI.IDMotivoControlCalidad, MC.Nombre AS NombreMotivoControlCalidad, DI.DocumentoReferencia, DI.FechaDocumento, "
        strSQL = strSQL & " DI.Observacion, DI.Nota1, DI.Nota2"
        strSQL = strSQL & " FROM DocumentoMovimientoInterno AS DI INNER JOIN"
        strSQL = strSQL & " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
        strSQL = strSQL & " Compania AS C ON DI.IDCompania = C.IDCompania LEFT OUTER JOIN"
        strSQL = strSQL & " MotivoAjuste AS MA ON DI.IDMotivoAjuste = MA.IDMotivoAjuste LEFT OUTER JOIN"
        strSQL = strSQL & " ClaseMotivoAjuste AS CMA ON DI.IDClaseMotivoAjuste = CMA.IDClaseMotivoAjuste LEFT OUTER JOIN"
        strSQL = strSQL & " CentroCosto AS CC ON DI.IDCentroCosto = CC.IDCentroCosto LEFT OUTER JOIN"
        strSQL = strSQL & " Filial AS F ON DI.IDFilial = F.IDFilial LEFT OUTER JOIN"
        strSQL = strSQL & " MotivoControlCalidad AS MC ON DI.IDMotivoControlCalidad = MC.IDMotivoControlCalidad"

        strSQL = strSQL & " WHERE IDDocumentoMovimientoInterno = '" & _EscapaTexto(IDDocumentoMovimientoInterno) & "'"

        If _EsTransaccion Then
            objDS = strConn.SeleccionaDB(strSQL, "DocumentoMovimientoInterno", Comando)
        Else
            objDS = strConn.SeleccionaDB(strSQL, "DocumentoMovimientoInterno")
        End If

        _Err = strConn.Err
        _ErrorStr = strConn.ErrorStr

        Return objDS

    End Function
#End Region

    ''' <summary>
    ''' Finds documents by the field named in CampoBusca, using ValorBusca. The company filter is
    ''' applied first whenever IDCompania is non-zero.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet

        Dim strConn As Object
        Dim strSQL As String
        Dim cadOuter As String
        Dim objDS As DataSet
        Dim arParameters() As Object
        Dim arEsParam() As Boolean

        strConn = TipoDB("strConnSQL")

        strSQL = "SELECT  DI.IDDocumentoMovimientoInterno, DI.IDBodega, B.Nombre AS NombreBodega, DI.IDCompania, C.Nombre AS NombreCompania, DI.IDMotivoAjuste, "
        strSQL = strSQL & " MA.Nombre AS NombreMotivoAjuste, DI.IDClaseMotivoAjuste, CMA.Nombre AS NombreClaseMotivoAjuste, DI.IDCentroCosto, CC.Nombre AS NombreCentroCosto, "
        strSQL = strSQL & " DI.IDFilial, F.Nombre AS NombreFilial, DI.IDMotivoControlCalidad, MC.Nombre AS NombreMotivoControlCalidad, DI.DocumentoReferencia, DI.FechaDocumento, "
        strSQL = strSQL & " DI.Observacion, DI.Nota1, DI.Nota2"
        strSQL = strSQL & " FROM DocumentoMovimientoInterno AS DI INNER JOIN"
        strSQL = strSQL & " Bodega AS B ON DI.IDBodega = B.IDBodega INNER JOIN"
        strSQL = strSQL & " Compania AS C ON DI.IDCompania = C.IDCompania LEFT OUTER JOIN"
        strSQL = strSQL & " MotivoAjuste AS MA ON DI.IDMotivoAjuste = MA.IDMotivoAjuste LEFT OUTER JOIN"
        strSQL = strSQL & " ClaseMotivoAjuste AS CMA ON DI.IDClaseMotivoAjuste = CMA.IDClaseMotivoAjuste LEFT OUTER JOIN"
        strSQL = strSQL & " CentroCosto AS CC ON DI.IDCentroCosto = CC.IDCentroCosto LEFT OUTER JOIN"
        strSQL = strSQL & " Filial AS F ON DI.IDFilial = F.IDFilial LEFT OUTER JOIN"
        strSQL = strSQL & " MotivoControlCalidad AS MC ON DI.IDMotivoControlCalidad = MC.IDMotivoControlCalidad"
        strSQL = strSQL & " WHERE 1 = 1"

        If IDCompania <> Nothing Then
            strSQL = strSQL & " AND DI.IDCompania = " & IDCompania.ToString
        End If

        ' A CampoBusca that matches no case adds no search condition, so every document, or every
        ' document of the company, is returned.
        Select Case CampoBusca
            Case "IDDocumentoMovimientoInterno"
                strSQL = strSQL & " AND IDDocumentoMovimientoInterno = '" & _EscapaTexto(ValorBusca) & "'"

            ' ID searches compare the column with quoted text, and the database performs the
            ' conversion.
            Case "IDBodega"
                strSQL = strSQL & " AND DI.IDBodega = '" & _EscapaTexto(ValorBusca) & "'"
            ' Name searches are prefix matches: ValorBusca "Cen" matches names starting with
            ' "Cen". Only quotes are doubled, so % or _ in ValorBusca still act as LIKE wildcards.
            Case "Bodega"
                strSQL = strSQL & " AND B.Nombre LIKE '" & _EscapaTexto(ValorBusca) & "%'"

            Case "IDMotivoAjuste"
                strSQL = strSQL & " AND DI.IDMotivoAjuste = '" & _EscapaTexto(ValorBusca) & "'"

            Case "MotivoAjuste"
                strSQL = strSQL & " AND MA.Nombre LIKE '" & _EscapaTexto(ValorBusca) & "%'"

            Case "IDClaseMotivoAjuste"
                strSQL = strSQL & " AND DI.IDClaseMotivoAjuste = '" & _EscapaTexto(ValorBusca) & "'"

            Case "ClaseMotivoAjuste"
                strSQL = strSQL & " AND CMA.Nombre LIKE '" & _EscapaTexto(ValorBusca) & "%'"

            Case "IDCentroCosto"
                strSQL = strSQL & " AND DI.IDCentroCosto = '" & _EscapaTexto(ValorBusca) & "'"

            Case "CentroCosto"
                strSQL = strSQL & " AND CC.Nombre LIKE '" & _EscapaTexto(ValorBusca) & "%'"

            Case "IDFilial"
                strSQL = strSQL & " AND DI.IDFilial = '" & _EscapaTexto(ValorBusca) & "'"

            Case "Filial"
                strSQL = strSQL & " AND F.Nombre LIKE '" & _EscapaTexto(ValorBusca) & "%'"

            Case "IDMotivoControlCalidad"
                strSQL = strSQL & " AND DI.IDMotivoControlCalidad  = '" & _EscapaTexto(ValorBusca) & "'"

            Case "MotivoControlCalidad"
                strSQL = strSQL & " AND MC.Nombre LIKE '" & _EscapaTexto(ValorBusca) & "%'"

            ' DocumentoReferencia is a prefix match, whereas the document key is matched exactly.
            Case "DocumentoReferencia"
                strSQL = strSQL & " AND DocumentoReferencia LIKE '" & _EscapaTexto(ValorBusca) & "%'"
        End Select

        strSQL = strSQL & _CadenaOrdena()

        If _EsTransaccion Then
            objDS = strConn.SeleccionaDB(strSQL, "DocumentoMovimientoInterno", Comando)
        Else
            objDS = strConn.SeleccionaDB(strSQL, "DocumentoMovimientoInterno")
        End If

        _Err = strConn.Err
        _ErrorStr = strConn.ErrorStr

        Return objDS

    End Function

    ''' <summary>
    ''' Loads the row for IDDocumentoMovimientoInterno into the properties and private name fields.
    ''' If the query fails, the properties are left untouched; if no row exists, _Err is set with a
    ''' message naming the key.
    ''' </summary>
    Private Sub _SeleccionaProceso()

        Dim objDS As DataSet
        Dim objDT As DataTable

        objDS = _SeleccionaLlave()

        If (Not _Err) Then
            objDT = objDS.Tables(0)

            If objDT.Rows.Count > 0 Then
                ' Only the first row is read; the key filter in _SeleccionaLlave selects the rows.
                IDDocumentoMovimientoInterno = objDT.Rows(0)("IDDocumentoMovimientoInterno")
                ' IDBodega and IDCompania are read without a NULL check because the INNER JOIN
                ' equality matches only non-NULL values.
                IDBodega = objDT.Rows(0)("IDBodega")
                _NombreBodega = objDT.Rows(0)("NombreBodega")
                IDCompania = objDT.Rows(0)("IDCompania")
                _NombreCompania = objDT.Rows(0)("NombreCompania")
                ' NULL becomes Nothing, and Nothing assigned to an Integer is 0. This mirrors the
                ' rule that 0 is written as NULL, so loading a row and calling Modifica writes the
                ' same NULLs back.
                IDMotivoAjuste = IIf(objDT.Rows(0).IsNull("IDMotivoAjuste"), Nothing, objDT.Rows(0)("IDMotivoAjuste"))
                _NombreMotivoAjuste = IIf(objDT.Rows(0).IsNull("NombreMotivoAjuste"), Nothing, objDT.Rows(0)("NombreMotivoAjuste"))
                IDClaseMotivoAjuste = IIf(objDT.Rows(0).IsNull("IDClaseMotivoAjuste"), Nothing, objDT.Rows(0)("IDClaseMotivoAjuste"))
                _NombreClaseMotivoAjuste = IIf(objDT.Rows(0).IsNull("NombreClaseMotivoAjuste"), Nothing, objDT.Rows(0)("NombreClaseMotivoAjuste"))
                IDCentroCosto = IIf(objDT.Rows(0).IsNull("IDCentroCosto"), Nothing, objDT.Rows(0)("IDCentroCosto"))
                _NombreCentroCosto = IIf(objDT.Rows(0).IsNull("NombreCentroCosto"), Nothing, objDT.Rows(0)("NombreCentroCosto"))
                IDFilial = IIf(objDT.Rows(0).IsNull("IDFilial"), Nothing, objDT.Rows(0)("IDFilial"))
                _NombreFilial = IIf(objDT.Rows(0).IsNull("NombreFilial"), Nothing, objDT.Rows(0)("NombreFilial"))
                IDMotivoControlCalidad = IIf(objDT.Rows(0).IsNull("IDMotivoControlCalidad"), Nothing, objDT.Rows(0)("IDMotivoControlCalidad"))
                _NombreMotivoControlCalidad = IIf(objDT.Rows(0).IsNull("NombreMotivoControlCalidad"), Nothing, objDT.Rows(0)("NombreMotivoControlCalidad"))
                DocumentoReferencia = IIf(objDT.Rows(0).IsNull("DocumentoReferencia"), Nothing, objDT.Rows(0)("DocumentoReferencia"))
                ' A NULL date becomes Date.MinValue, which _Agrega and _Modifica write back as
                ' NULL.
                FechaDocumento = IIf(objDT.Rows(0).IsNull("FechaDocumento"), Nothing, objDT.Rows(0)("FechaDocumento"))
                Observacion = IIf(objDT.Rows(0).IsNull("Observacion"), Nothing, objDT.Rows(0)("Observacion"))
                Nota1 = IIf(objDT.Rows(0).IsNull("Nota1"), Nothing, objDT.Rows(0)("Nota1"))
                Nota2 = IIf(objDT.Rows(0).IsNull("Nota2"), Nothing, objDT.Rows(0)("Nota2"))
            Else
                ' Marks the missing row as an error, so callers can tell "not found" apart from a
                ' successful load.
                _Err = True
                _ErrorStr = "Falta información en la entidad DocumentoMovimientoInterno para el IDDocumentoMovimientoInterno " & IDDocumentoMovimientoInterno.ToString
            End If
        End If

        ' objDT is assigned only on the success path, so both disposals check for Nothing first.
        If Not objDS Is Nothing Then
            objDS.Dispose()
            objDS = Nothing
        End If

        If Not objDT Is Nothing Then
            objDT.Dispose()
            objDT = Nothing
        End If

    End Sub

#Region "CuentaPorCondicion"
    ''' <summary>
    ''' PorLlave is the only option and counts rows that have the current key.
    ''' </summary>
    Public Enum OpcionCuenta
        PorLlave
    End Enum

    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta) As String
        Dim strSQL As String
        Select Case OpcionCuenta
            Case OpcionCuenta.PorLlave
                strSQL = "SELECT COUNT(*) AS nRegistros"
                strSQL += " FROM DocumentoMovimientoInterno"
                strSQL += " WHERE IDDocumentoMovimientoInterno = '" & _EscapaTexto(IDDocumentoMovimientoInterno) & "'"
        End Select
        Return strSQL
    End Function

    ''' <summary>
    ''' Returns the count as a Double, or 0 when the query fails. _Err and _ErrorStr are written
    ''' only on failure, so after a successful count they keep whatever an earlier call left.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim intNumReg As Integer = 0

        Dim strConn As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim cadOuter As String = CadenaOuter()

        Dim objDS As DataSet
        Dim objDt As DataTable

        strSQL = _CreaCuentaCondicion(OpcionCuenta)
        If _EsTransaccion Then
            objDS = strConn.SeleccionaDB(strSQL, "DocumentoMovimientoInterno", Comando)
        Else
            objDS = strConn.SeleccionaDB(strSQL, "DocumentoMovimientoInterno")
        End If
        ' Checks the connection object's error flag directly, before touching Tables(0).
        If Not strConn.err Then
            objDt = objDS.Tables(0)

            If objDt.Rows.Count > 0 Then
                ' A NULL count maps to Nothing, which becomes 0 in the Integer.
                intNumReg = IIf(objDt.Rows(0).IsNull("nRegistros"), Nothing, objDt.Rows(0)("nRegistros"))
            End If
        Else
            _Err = strConn.Err
            _ErrorStr = strConn.ErrorStr
        End If

        If Not objDS Is Nothing Then
            objDS.Dispose()
            objDS = Nothing
        End If

        If Not objDt Is Nothing Then
            objDt.Dispose()
            objDt = Nothing
        End If

        Return intNumReg

    End Function
#End Region

#End Region

#Region "Funciones"

    ''' <summary>
    ''' Doubles single quotes so a value stays one SQL literal: O'Brien becomes O''Brien. Nothing
    ''' returns Nothing, which callers rely on when IIf evaluates both branches.
    ''' </summary>
    Private Function _EscapaTexto(ByVal Valor As String) As String
        If Valor Is Nothing Then
            Return Nothing
        End If
        Return Valor.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Turns CampoOrdena into a bracketed ORDER BY clause. Example: "DI.FechaDocumento, IDBodega"
    ''' with TipoOrdena "desc" gives " ORDER BY [DI].[FechaDocumento], [IDBodega] DESC". One
    ''' direction applies to every listed column.
    ''' </summary>
    Private Function _CadenaOrdena() As String
        ' Prefixing "" turns Nothing into an empty string, so Split does not throw.
        Dim campos() As String = ("" & CampoOrdena).Split(","c)
        For i As Integer = 0 To campos.Length - 1
            Dim partes() As String = campos(i).Trim().Split("."c)
            For j As Integer = 0 To partes.Length - 1
                ' Doubling "]" keeps a name inside its brackets: "a]b" becomes "[a]]b]".
                partes(j) = "[" & partes(j).Trim().Replace("]", "]]") & "]"
            Next
            campos(i) = String.Join(".", partes)
        Next
        Dim tipo As String = "ASC"
        ' Any TipoOrdena other than "DESC" in any letter case, including Nothing, orders
        ' ascending.
        If String.Equals(("" & TipoOrdena).Trim(), "DESC", StringComparison.OrdinalIgnoreCase) Then
            tipo = "DESC"
        End If
        Return " ORDER BY " & String.Join(", ", campos) & " " & tipo
    End Function

#End Region

#Region "Ejecucion Publico"

    ''' <summary>
    ''' The public members forward to their private counterparts unchanged; failures surface only
    ''' through _Err and _ErrorStr.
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
    Public Sub Modifica(ByVal TipoModificacion As TipoModificacion)

        _Modifica(TipoModificacion)

    End Sub

    Public Function Selecciona() As DataSet

        Return _Selecciona()

    End Function

    ''' <summary>
    ''' The enum value widens to Integer to match the private overload.
    ''' </summary>
    Public Function Selecciona(ByVal OpcionConsulta As OpcionConsulta) As DataSet
        Return _Selecciona(OpcionConsulta)
    End Function

    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca() As DataSet

        Return _SeleccionaBusca()

    End Function

    ''' <summary>
    ''' IDDocumentoMovimientoInterno must be set first, because it is the only input to the lookup.
    ''' </summary>
    Public Sub SeleccionaProceso()

        _SeleccionaProceso()

    End Sub

    ''' <summary>
    ''' The comma-separated names match CampoBusca cases in _SeleccionaBusca, and ddlBusqueda is
    ''' passed on by reference as received.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)

        _ComboBusqueda("IDDocumentoMovimientoInterno, IDBodega, Bodega, IDMotivoAjuste, MotivoAjuste, IDMotivoControlCalidad, MotivoControlCalidad, DocumentoReferencia", ddlBusqueda)

    End Sub

    ''' <summary>
    ''' For PorLlave the result is 0 when no document has the current key, or when the query fails.
    ''' </summary>
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function


#End Region

End Class
