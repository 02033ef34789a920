' Maps rows of the DetalleAsignaExistencia table to an in-memory entity and back. Every SQL
' statement is built as concatenated text and handed to the object returned by
' TipoDB("strConnSQL"). Callers fill the properties and then call a public method, which forwards
' to a private method of the same name. That method builds SQL from the current property values,
' runs it through EjecutaDB or SeleccionaDB, and copies the data object's Err and ErrorStr into
' _Err and _ErrorStr. Zero numbers and Nothing strings are written as SQL NULL and matched with IS
' NULL. Setting Comando routes every later statement on the instance through that command object.
Imports LORSANIX.AccesoDatos.General_ClassDB
Imports LORSANIX.WMSTableAdapters.General_TableAdapter
Imports LORSANIX.General_Module

''' <summary>
''' After any public data method, _Err and _ErrorStr hold the outcome of the last database call.
''' None of these Subs returns a status of its own, so callers must read those members to learn
''' whether the statement worked.
''' </summary>
Public Class DetalleAsignaExistencia_Class

#Region "Propiedades"

    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Kept as Object and passed unchanged as the extra argument to EjecutaDB and SeleccionaDB
    ''' whenever _EsTransaccion is True.
    ''' </summary>
    Private _Comando As Object
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            ' Assigning any value, even Nothing, turns the flag on. Nothing in this class turns it
            ' back off, and Reinicia leaves it as it is, so a reused instance keeps running its
            ' statements through the same command.
            _EsTransaccion = True
        End Set
    End Property
    ''' <summary>
    ''' False until Comando is set. Each data method branches on it to choose between the call that
    ''' takes the command and the call that takes only the SQL text.
    ''' </summary>
    Private _EsTransaccion As Boolean = False

    ''' <summary>
    ''' IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida and IDDetalleAsignaExistencia
    ''' together form the WHERE key used by Elimina, both Modifica overloads, SeleccionaLlave and
    ''' SeleccionaProceso.
    ''' </summary>
    Private _IDDocumentoSalida As String
    Public Property IDDocumentoSalida() As String
        Get
            Return _IDDocumentoSalida
        End Get
        Set(ByVal Value As String)
            _IDDocumentoSalida = Value
        End Set
    End Property
    Private _IDDetalleSalida As Long
    Public Property IDDetalleSalida() As Long
        Get
            Return _IDDetalleSalida
        End Get
        Set(ByVal Value As Long)
            _IDDetalleSalida = Value
        End Set
    End Property
    Private _IDSubDetalleSalida As Long
    Public Property IDSubDetalleSalida() As Long
        Get
            Return _IDSubDetalleSalida
        End Get
        Set(ByVal Value As Long)
            _IDSubDetalleSalida = Value
        End Set
    End Property
    ''' <summary>
    ''' The Long property is backed by an Integer field, so the setter narrows the value. A value
    ''' outside the Integer range raises an OverflowException when assigned.
    ''' </summary>
    Private _IDDetalleAsignaExistencia As Integer
    Public Property IDDetalleAsignaExistencia() As Long
        Get
            Return _IDDetalleAsignaExistencia
        End Get
        Set(ByVal Value As Long)
            _IDDetalleAsignaExistencia = Value
        End Set
    End Property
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
    Private _IDProducto As String
    Public Property IDProducto() As String
        Get
            Return _IDProducto
        End Get
        Set(ByVal Value As String)
            _IDProducto = Value
        End Set
    End Property
    ''' <summary>
    ''' Zero means no container type. Inserts and updates write NULL for it, and the grouped queries
    ''' then match it with IS NULL.
    ''' </summary>
    Private _IDTipoContenedor As Integer
    Public Property IDTipoContenedor() As Integer
        Get
            Return _IDTipoContenedor
        End Get
        Set(ByVal Value As Integer)
            _IDTipoContenedor = Value
        End Set
    End Property
    ''' <summary>
    ''' Nothing is written as NULL. In VB an empty string also compares equal to Nothing, so "" is
    ''' written as NULL as well; the same holds for IDTipoLote and Lote.
    ''' </summary>
    Private _IDEstadoCalidad As String
    Public Property IDEstadoCalidad() As String
        Get
            Return _IDEstadoCalidad
        End Get
        Set(ByVal Value As String)
            _IDEstadoCalidad = Value
        End Set
    End Property
    Private _IDTipoLote As String
    Public Property IDTipoLote() As String
        Get
            Return _IDTipoLote
        End Get
        Set(ByVal Value As String)
            _IDTipoLote = Value
        End Set
    End Property
    Private _Lote As String
    Public Property Lote() As String
        Get
            Return _Lote
        End Get
        Set(ByVal Value As String)
            _Lote = Value
        End Set
    End Property
    ''' <summary>
    ''' Rounded to nDECIMALES places both when stored and when read, so SQL literals and comparisons
    ''' always use the rounded value. For instance, if nDECIMALES were 2, setting 12.346 would store
    ''' 12.35. Zero means no value and becomes NULL in the database.
    ''' </summary>
    Private _UnidadXCaja As Double
    Public Property UnidadXCaja() As Double
        Get
            Return Math.Round(_UnidadXCaja, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _UnidadXCaja = Math.Round(Value, nDECIMALES)
        End Set
    End Property
    Private _CajaXConjunto As Long
    Public Property CajaXConjunto() As Long
        Get
            Return _CajaXConjunto
        End Get
        Set(ByVal Value As Long)
            _CajaXConjunto = Value
        End Set
    End Property
    ''' <summary>
    ''' Rounded like UnidadXCaja. Agrega and the parameterless Modifica write it as the new
    ''' quantity. Modifica(TipoModificacion.CantidadAsignada) instead adds it to the stored quantity
    ''' as a delta.
    ''' </summary>
    Private _CantidadAsignada As Double
    Public Property CantidadAsignada() As Double
        Get
            Return Math.Round(_CantidadAsignada, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _CantidadAsignada = Math.Round(Value, nDECIMALES)
        End Set
    End Property
    ''' <summary>
    ''' IDEmbarque, IDDetalleEmbarque and SecuenciaCarga are not columns of DetalleAsignaExistencia.
    ''' They only filter the DetalleSalida side of the shipment queries in _CreaCadenaConsulta_SQL,
    ''' _ORA and _DB2.
    ''' </summary>
    Private _IDEmbarque As String
    Public Property IDEmbarque() As String
        Get
            Return _IDEmbarque
        End Get
        Set(ByVal value As String)
            _IDEmbarque = value
        End Set
    End Property
    Private _IDDetalleEmbarque As Long
    Public Property IDDetalleEmbarque() As Long
        Get
            Return _IDDetalleEmbarque
        End Get
        Set(ByVal value As Long)
            _IDDetalleEmbarque = value
        End Set
    End Property
    Private _SecuenciaCarga As Long
    Public Property SecuenciaCarga() As Long
        Get
            Return _SecuenciaCarga
        End Get
        Set(ByVal value As Long)
            _SecuenciaCarga = value
        End Set
    End Property
    ''' <summary>
    ''' Only Reinicia touches this property. The PreparaSurtido queries return a SurtidoInterno
    ''' column in their DataSet, but no method here copies it back into the property.
    ''' </summary>
    Private _SurtidoInterno As String
    Public Property SurtidoInterno() As String
        Get
            Return _SurtidoInterno
        End Get
        Set(ByVal value As String)
            _SurtidoInterno = value
        End Set
    End Property

#End Region

#Region "Metodos"

    ''' <summary>
    ''' Builds one INSERT naming all fourteen columns, in the same order as the VALUES list. The
    ''' four key fields, IDBodega, IDCompania and IDProducto are always written as given; the other
    ''' fields become NULL when zero or Nothing. Example: IDTipoContenedor 0, Lote "A'1" and
    ''' CantidadAsignada 5.5 produce ...,NULL,...,'A''1',...,5.5).
    ''' </summary>
    Private Sub _Agrega()
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        strSQL = " INSERT INTO DetalleAsignaExistencia(IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,"
        strSQL += " IDDetalleAsignaExistencia,IDBodega,IDCompania,IDProducto,IDTipoContenedor,"
        strSQL += " IDEstadoCalidad,IDTipoLote,Lote,UnidadXCaja,CajaXConjunto,CantidadAsignada)"
        strSQL += " VALUES ('"
        ' Single quotes inside the value are doubled, so the literal ends only at the quote the
        ' code adds. For example, O'K is sent as 'O''K'.
        strSQL += Replace(Me.IDDocumentoSalida, "'", "''") & "',"
        strSQL += Me.IDDetalleSalida.ToString & ","
        strSQL += Me.IDSubDetalleSalida.ToString & ","
        strSQL += Me.IDDetalleAsignaExistencia.ToString & ","
        strSQL += Me.IDBodega.ToString & ","
        strSQL += Me.IDCompania.ToString & ",'"
        strSQL += Replace(Me.IDProducto, "'", "''") & "',"
        ' A zero container type is stored as NULL rather than 0. The IS NULL filters in the
        ' TipoConsulta queries rely on this to find the row again.
        strSQL += IIf(Me.IDTipoContenedor = 0, "NULL", Me.IDTipoContenedor.ToString) + ","
        ' Both Nothing and "" compare equal to Nothing here, so either one is written as NULL. A
        ' non-empty value is quoted, with its own quotes doubled.
        strSQL += IIf(Me.IDEstadoCalidad = Nothing, "NULL", "'" & Replace(Me.IDEstadoCalidad, "'", "''") & "'") + ","
        strSQL += IIf(Me.IDTipoLote = Nothing, "NULL", "'" & Replace(Me.IDTipoLote, "'", "''") & "'") + ","
        strSQL += IIf(Me.Lote = Nothing, "NULL", "'" & Replace(Me.Lote, "'", "''") & "'") + ","
        ' InvariantCulture keeps the decimal separator a period whatever the machine's regional
        ' settings. Without it, 2.5 could be sent as 2,5, which SQL would read as two separate
        ' values.
        strSQL += IIf(Me.UnidadXCaja = 0, "NULL", Me.UnidadXCaja.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ","
        strSQL += IIf(Me.CajaXConjunto = 0, "NULL", Me.CajaXConjunto.ToString) + ","
        ' A quantity of zero is stored as NULL, not 0, and the closing parenthesis ends the VALUES
        ' list.
        strSQL += IIf(Me.CantidadAsignada = 0, "NULL", Me.CantidadAsignada.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ")"
        ' When Comando is set, the statement runs through that command. Otherwise EjecutaDB
        ' receives only the SQL text.
        If _EsTransaccion Then
            objDB.EjecutaDB(strSQL, Me.Comando)
        Else
            objDB.EjecutaDB(strSQL)
        End If
        ' Err and ErrorStr are copied after either branch, so the caller sees the result of this
        ' statement and not of an earlier one.
        Me._Err = objDB.Err
        Me._ErrorStr = objDB.ErrorStr
    End Sub
    ''' <summary>
    ''' Only the four key fields take part in the WHERE clause; the other properties are ignored.
    ''' They must therefore hold the target row's key, for example as loaded by SeleccionaProceso,
    ''' before Elimina is called.
    ''' </summary>
    Private Sub _Elimina()
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        strSQL = "DELETE FROM DetalleAsignaExistencia"
        strSQL += " WHERE IDDocumentoSalida = '" & Replace(Me.IDDocumentoSalida, "'", "''") & "'"
        strSQL += "   AND IDDetalleSalida = " & Me.IDDetalleSalida.ToString
        strSQL += "   AND IDSubDetalleSalida = " & Me.IDSubDetalleSalida.ToString
        strSQL += "   AND IDDetalleAsignaExistencia = " & Me.IDDetalleAsignaExistencia.ToString
        If _EsTransaccion Then
            objDB.EjecutaDB(strSQL, Me.Comando)
        Else
            objDB.EjecutaDB(strSQL)
        End If
        Me._Err = objDB.Err
        Me._ErrorStr = objDB.ErrorStr
    End Sub
    ''' <summary>
    ''' The return type is implicit Object and holds a String. TipoModificacion has a single member,
    ''' CantidadAsignada, so that case is the one that builds a complete statement with SET and
    ''' WHERE clauses.
    ''' </summary>
    Private Function _CreaCadenaModificacion(ByVal OpcionModificacion As TipoModificacion)
        Dim strSQL As String = "UPDATE DetalleAsignaExistencia SET "
        Select Case OpcionModificacion
            Case TipoModificacion.CantidadAsignada
                ' Adds to the stored value instead of overwriting it, and the database computes
                ' the sum inside the one UPDATE. Example: a stored 10 with the property at -3
                ' leaves 7, and two calls with 2 each take 10 to 14.
                strSQL += " CantidadAsignada = CantidadAsignada + " & Me.CantidadAsignada.ToString(System.Globalization.CultureInfo.InvariantCulture)
                strSQL += " WHERE IDDocumentoSalida = '" & Replace(Me.IDDocumentoSalida, "'", "''") & "'"
                strSQL += "   AND IDDetalleSalida = " & Me.IDDetalleSalida.ToString
                strSQL += "   AND IDSubDetalleSalida = " & Me.IDSubDetalleSalida.ToString
                strSQL += "   AND IDDetalleAsignaExistencia = " & Me.IDDetalleAsignaExistencia.ToString
        End Select
        Return strSQL
    End Function
    ''' <summary>
    ''' Runs the text from _CreaCadenaModificacion under the same Comando rule as the other writes,
    ''' then copies the error state.
    ''' </summary>
    Private Sub _Modifica(ByVal OpcionModificacion As TipoModificacion)
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        strSQL = _CreaCadenaModificacion(OpcionModificacion)
        If _EsTransaccion Then
            objDB.EjecutaDB(strSQL, Me.Comando)
        Else
            objDB.EjecutaDB(strSQL)
        End If
        Me._Err = objDB.Err
        Me._ErrorStr = objDB.ErrorStr
    End Sub
    ''' <summary>
    ''' Overwrites every non-key column of the row matched by the four key fields with the current
    ''' properties. Zero or Nothing becomes NULL, the same way _Agrega writes them, so a property
    ''' left empty clears its column. To change only the quantity, use the TipoModificacion
    ''' overload.
    ''' </summary>
    Private Sub _Modifica()
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        strSQL = "UPDATE DetalleAsignaExistencia SET "
        strSQL += " IDBodega = " & Me.IDBodega.ToString & ","
        strSQL += " IDCompania = " & Me.IDCompania.ToString & ","
        strSQL += " IDProducto = '" & Replace(Me.IDProducto, "'", "''") & "',"
        strSQL += " IDTipoContenedor = " + IIf(Me.IDTipoContenedor = 0, "NULL", Me.IDTipoContenedor.ToString) + ","
        strSQL += " IDEstadoCalidad = " + IIf(Me.IDEstadoCalidad = Nothing, "NULL", "'" & Replace(Me.IDEstadoCalidad, "'", "''") & "'") + ","
        strSQL += " IDTipoLote = " + IIf(Me.IDTipoLote = Nothing, "NULL", "'" & Replace(Me.IDTipoLote, "'", "''") & "'") + ","
        strSQL += " Lote = " + IIf(Me.Lote = Nothing, "NULL", "'" & Replace(Me.Lote, "'", "''") & "'") + ","
        strSQL += " UnidadXCaja = " + IIf(Me.UnidadXCaja = 0, "NULL", Me.UnidadXCaja.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ","
        strSQL += " CajaXConjunto = " + IIf(Me.CajaXConjunto = 0, "NULL", Me.CajaXConjunto.ToString) + ","
        ' This assignment has no trailing comma because the WHERE clause follows directly.
        strSQL += " CantidadAsignada = " + IIf(Me.CantidadAsignada = 0, "NULL", Me.CantidadAsignada.ToString(System.Globalization.CultureInfo.InvariantCulture))
        strSQL += " WHERE IDDocumentoSalida = '" & Replace(Me.IDDocumentoSalida, "'", "''") & "'"
        strSQL += "   AND IDDetalleSalida = " & Me.IDDetalleSalida.ToString
        strSQL += "   AND IDSubDetalleSalida = " & Me.IDSubDetalleSalida.ToString
        strSQL += "   AND IDDetalleAsignaExistencia = " & Me.IDDetalleAsignaExistencia.ToString
        If _EsTransaccion Then
            objDB.EjecutaDB(strSQL, Me.Comando)
        Else
            objDB.EjecutaDB(strSQL)
        End If
        Me._Err = objDB.Err
        Me._ErrorStr = objDB.ErrorStr
    End Sub
    ''' <summary>
    ''' Returns every row of the table with no filter. If either CampoOrdena or TipoOrdena is
    ''' Nothing, rows come back in key order. Otherwise both values are pasted into ORDER BY as
    ''' given; for example, "Lote" and "DESC" produce ORDER BY Lote DESC.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        strSQL = " SELECT IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,"
        strSQL += " IDDetalleAsignaExistencia,IDBodega,IDCompania,IDProducto,IDTipoContenedor,"
        strSQL += " IDEstadoCalidad,IDTipoLote,Lote,UnidadXCaja,CajaXConjunto,CantidadAsignada"
        strSQL += " FROM DetalleAsignaExistencia"
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            strSQL += " ORDER BY IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,IDDetalleAsignaExistencia"
        Else
            strSQL += " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
        End If
        ' The result is returned by assigning to the function name inside each branch, before the
        ' error state is copied.
        If _EsTransaccion Then
            Dim dtsDetalleAsignaExistencia As DataSet = objDB.SeleccionaDB(strSQL, "DetalleAsignaExistencia", Me.Comando)
            _Selecciona = dtsDetalleAsignaExistencia
        Else
            Dim dtsDetalleAsignaExistencia As DataSet = objDB.SeleccionaDB(strSQL, "DetalleAsignaExistencia")
            _Selecciona = dtsDetalleAsignaExistencia
        End If
        Me._Err = objDB.Err
        Me._ErrorStr = objDB.ErrorStr
    End Function
    ''' <summary>
    ''' Chooses which query _CreaCadenaConsulta_SQL builds. The ORA and DB2 builders handle only
    ''' PreparaSurtido.
    ''' </summary>
    Public Enum TipoConsulta
        PreparaSurtido
        PreparaSurtidoDetalles
        ParaUnDetalleSalida
        PreparaSurtidoConPeso
        PreparaSurtidoDetallesConPeso
        DesAsignacionParcial
    End Enum
    ''' <summary>
    ''' Each case reads its own set of properties as filters, listed per case below, and ignores the
    ''' rest. Every case builds the complete statement in strSQL.
    ''' </summary>
    Private Function _CreaCadenaConsulta_SQL(ByVal OpcionConsulta As TipoConsulta) As String
        Dim strSQL As String
        Select Case OpcionConsulta
            ' Totals the assigned quantity per company, product, quality state, container, lot
            ' type, lot and pack sizes for the output lines of one shipment detail and load
            ' sequence. It needs IDEmbarque, IDDetalleEmbarque and SecuenciaCarga. Example: two
            ' assignment rows for the same product and lot with 4 and 6 assigned come back as one
            ' row with CantidadAsignada 10.
            Case TipoConsulta.PreparaSurtido
                strSQL = "SELECT DAE.IDCompania, DAE.IDProducto, DAE.IDEstadoCalidad, DAE.IDTipoContenedor, DAE.IDTipoLote, DAE.Lote, DAE.UnidadXCaja, "
                strSQL += " DAE.CajaXConjunto, CS.SurtidoInterno, SUM(DAE.CantidadAsignada) AS CantidadAsignada, P.ProductoActivo"
                strSQL += " FROM DetalleAsignaExistencia AS DAE INNER JOIN"
                strSQL += " DocumentoSalida AS DS ON DAE.IDDocumentoSalida = DS.IDDocumentoSalida INNER JOIN"
                strSQL += " DetalleSalida AS DetS ON DAE.IDDocumentoSalida = DetS.IDDocumentoSalida AND DAE.IDDetalleSalida = DetS.IDDetalleSalida AND "
                strSQL += " DAE.IDSubDetalleSalida = DetS.IDSubDetalleSalida INNER JOIN"
                ' The document's warehouse, company and output type select the
                ' ConfiguracionSurtido row that supplies SurtidoInterno. Because every join here
                ' is inner, an assignment with no matching configuration, CriterioSurtido or
                ' Producto row is left out of the result.
                strSQL += " ConfiguracionSurtido AS CS ON DS.IDBodega = CS.IDBodega AND DS.IDCompania = CS.IDCompania AND DS.IDTipoSalida = CS.IDTipoSalida INNER JOIN"
                strSQL += " CriterioSurtido AS CriSur ON DAE.IDCompania = CriSur.IDCompania AND DAE.IDProducto = CriSur.IDProducto"
                strSQL += " INNER JOIN Producto P ON  DetS.IDCompania = P.IDCompania AND DetS.IDProducto = P.IDProducto "
                strSQL += " WHERE CriSur.Pesar = 'NO' " 'Agregarlo solo para que funcione, esta validacion esta en el Link anterior
                ' A product with Pesar 'NO' appears in this query only when it has no
                ' ConfiguracionSurtidoPC row for the same warehouse, company and product. When it
                ' does have one, it appears in PreparaSurtidoConPeso instead.
                strSQL += " AND NOT EXISTS  (SELECT * FROM ConfiguracionSurtidoPC  CSPC "
                strSQL += " where CSPC.idbodega =DAE.IDBodega"
                strSQL += " and CSPC.IDCompania = DAE.IDCompania"
                strSQL += " and CSPC.IDProducto = DAE.IDProducto)"
                strSQL += " AND DetS.IDEmbarque = '" & Replace(Me.IDEmbarque, "'", "''") & "'"
                strSQL += " AND DetS.IDDetalleEmbarque = " & Me.IDDetalleEmbarque.ToString
                strSQL += " AND DetS.SecuenciaCarga = " & Me.SecuenciaCarga.ToString
                ' SurtidoInterno and ProductoActivo are in the GROUP BY so they can be selected
                ' next to the SUM. They add no grouping of their own as long as each group maps to
                ' a single value of each.
                strSQL += " GROUP BY DAE.IDCompania,DAE.IDProducto,DAE.IDEstadoCalidad,DAE.IDTipoContenedor, "
                strSQL += " DAE.IDTipoLote,DAE.Lote,DAE.UnidadXCaja,DAE.CajaXConjunto,CS.SurtidoInterno,P.ProductoActivo "
                strSQL += " ORDER BY DAE.IDCompania,DAE.IDProducto,"
                strSQL += " DAE.IDEstadoCalidad,DAE.IDTipoContenedor, DAE.IDTipoLote,DAE.Lote ASC,"
                strSQL += " DAE.UnidadXCaja,DAE.CajaXConjunto,CS.SurtidoInterno"
            ' Works the reverse way from PreparaSurtido. Given one group's values plus the
            ' shipment filters, it lists the output lines that make up the group. Each line comes
            ' with its own DetalleSalida CantidadAsignada, the summed assignment rows, and the
            ' summed CantidadRequerida from DesgloseDetalleTareaSurtido, where a missing breakdown
            ' counts as 0.
            Case TipoConsulta.PreparaSurtidoDetalles
                strSQL = " SELECT DAE.IDDocumentoSalida, DAE.IDDetalleSalida, DAE.IDSubDetalleSalida, "
                strSQL += " DetS.CantidadAsignada AS CantidadAsignadaDS,  "
                strSQL += " SUM(DAE.CantidadAsignada) AS CantidadAsignada, "
                strSQL += " SUM(ISNULL(DDTS.CantidadRequerida, 0)) AS CantidadDetalle "
                ' Comma joins are mixed with a LEFT OUTER JOIN here. The outer join binds only to
                ' DetalleAsignaExistencia, the last table in the comma list, while DetalleSalida
                ' and DocumentoSalida are joined through the WHERE conditions.
                strSQL += " FROM DetalleSalida DetS, DocumentoSalida DS, DetalleAsignaExistencia  DAE "
                strSQL += " LEFT OUTER JOIN DesgloseDetalleTareaSurtido AS DDTS ON DAE.IDDocumentoSalida = DDTS.IDDocumentoSalida "
                strSQL += " AND DAE.IDDetalleSalida = DDTS.IDDetalleSalida AND DAE.IDSubDetalleSalida =  DDTS.IDSubDetalleSalida "
                strSQL += " WHERE DAE.IDDocumentoSalida = DS.IDDocumentoSalida "
                strSQL += " AND DAE.IDDocumentoSalida = DetS.IDDocumentoSalida "
                strSQL += " AND DAE.IDDetalleSalida  = DetS.IDDetalleSalida "
                strSQL += " AND DAE.IDSubDetalleSalida =  DetS.IDSubDetalleSalida "
                strSQL += " AND DAE.IDCompania = " & Me.IDCompania.ToString & " "
                strSQL += " AND DAE.IDProducto = '" & Replace(Me.IDProducto, "'", "''") & "' "
                ' Unlike the attributes below, the quality state has no IS NULL branch and is
                ' always compared with =.
                strSQL += " AND DAE.IDEstadoCalidad = '" & Replace(Me.IDEstadoCalidad, "'", "''") & "' "
                strSQL += " AND DetS.IDEmbarque = '" & Replace(Me.IDEmbarque, "'", "''") & "' "
                strSQL += " AND DetS.IDDetalleEmbarque = " & Me.IDDetalleEmbarque.ToString & " "
                strSQL += " AND DetS.SecuenciaCarga = " & Me.SecuenciaCarga.ToString & " "
                ' Each optional attribute is matched with = when set and with IS NULL when zero or
                ' Nothing, mirroring how _Agrega stored it, because = NULL never matches in SQL.
                ' Example: IDTipoContenedor 0 adds AND DAE.IDTipoContenedor IS NULL.
                If Me.IDTipoContenedor <> 0 Then
                    strSQL += " AND DAE.IDTipoContenedor = " & Me.IDTipoContenedor.ToString
                Else
                    strSQL += " AND DAE.IDTipoContenedor IS NULL"
                End If
                If Me.IDTipoLote <> Nothing Then
                    strSQL += " AND DAE.IDTipoLote = '" & Replace(Me.IDTipoLote, "'", "''") & "'"
                Else
                    strSQL += " AND DAE.IDTipoLote IS NULL"
                End If
                If Me.Lote <> Nothing Then
                    strSQL += " AND DAE.Lote = '" & Replace(Me.Lote, "'", "''") & "'"
                Else
                    strSQL += " AND DAE.Lote IS NULL"
                End If
                ' The rounded property value is written with InvariantCulture. It must equal the
                ' stored value exactly for the row to match.
                If Me.UnidadXCaja <> 0 Then
                    strSQL += " AND DAE.UnidadXCaja = " & Me.UnidadXCaja.ToString(System.Globalization.CultureInfo.InvariantCulture)
                Else
                    strSQL += " AND DAE.UnidadXCaja IS NULL"
                End If
                If Me.CajaXConjunto <> 0 Then
                    strSQL += " AND DAE.CajaXConjunto = " & Me.CajaXConjunto.ToString
                Else
                    strSQL += " AND DAE.CajaXConjunto IS NULL "
                End If
                strSQL += " GROUP BY DAE.IDDocumentoSalida,DAE.IDDetalleSalida,DAE.IDSubdetalleSalida,DetS.CantidadAsignada"
                strSQL += " ORDER BY DAE.IDDocumentoSalida,DAE.IDDetalleSalida,DAE.IDSubdetalleSalida"
                'Este metodo traera de acuerdo a  la agrupacion del surtido
                'los detalles de la salida, esto apoyara para surtir manual 
                'por detalle
            Case TipoConsulta.ParaUnDetalleSalida
                ' Lists every assignment row of one output line, identified by document, line and
                ' sub-line. No ORDER BY is applied.
                strSQL = "SELECT IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,"
                strSQL += " IDDetalleAsignaExistencia,IDBodega,IDCompania,"
                strSQL += " IDProducto,IDTipoContenedor,IDEstadoCalidad,"
                strSQL += " IDTipoLote,Lote,UnidadXCaja,CajaXConjunto,"
                strSQL += " CantidadAsignada"
                strSQL += " FROM DetalleAsignaExistencia"
                strSQL += " WHERE IDDocumentoSalida = '" & Me.IDDocumentoSalida & "'"
                strSQL += " AND IDDetalleSalida = " & Me.IDDetalleSalida.ToString
                strSQL += " AND IDSubDetalleSalida = " & Me.IDSubDetalleSalida.ToString
            ' Uses the same grouping as PreparaSurtido but keeps one row per output line, since
            ' document, line and sub-line are in both the select and the GROUP BY. It covers
            ' products with Pesar 'SI', or with Pesar 'NO' and a ConfiguracionSurtidoPC row. It
            ' filters by IDEmbarque and IDDetalleEmbarque only and does not read SecuenciaCarga.
            Case TipoConsulta.PreparaSurtidoConPeso
                strSQL = " SELECT DAE.IDDocumentoSalida, DAE.IDDetalleSalida, DAE.IDSubDetalleSalida, DAE.IDCompania, DAE.IDProducto, DAE.IDEstadoCalidad, "
                strSQL += " DAE.IDTipoContenedor, DAE.IDTipoLote, DAE.Lote, DAE.UnidadXCaja, DAE.CajaXConjunto, CS.SurtidoInterno, SUM(DAE.CantidadAsignada) AS CantidadAsignada, P.ProductoActivo"
                strSQL += " FROM DetalleAsignaExistencia AS DAE INNER JOIN"
                strSQL += " DocumentoSalida AS DS ON DAE.IDDocumentoSalida = DS.IDDocumentoSalida INNER JOIN"
                strSQL += " DetalleSalida AS DetS ON DAE.IDDocumentoSalida = DetS.IDDocumentoSalida AND DAE.IDDetalleSalida = DetS.IDDetalleSalida AND "
                strSQL += " DAE.IDSubDetalleSalida = DetS.IDSubDetalleSalida INNER JOIN"
                strSQL += " ConfiguracionSurtido AS CS ON DS.IDBodega = CS.IDBodega AND DS.IDCompania = CS.IDCompania AND DS.IDTipoSalida = CS.IDTipoSalida INNER JOIN"
                strSQL += " CriterioSurtido AS CriSur ON DAE.IDCompania = CriSur.IDCompania AND DAE.IDProducto = CriSur.IDProducto"
                strSQL += " INNER JOIN Producto P ON DetS.IDCompania = P.IDCompania AND DetS.IDProducto = P.IDProducto "
                strSQL += " WHERE DetS.IDEmbarque = '" & Replace(Me.IDEmbarque, "'", "''") & "'"
                strSQL += " AND DetS.IDDetalleEmbarque = " & Me.IDDetalleEmbarque.ToString
                strSQL += " AND (CriSur.Pesar = 'SI' "
                strSQL += " OR (CriSur.Pesar = 'NO' "
                strSQL += " AND EXISTS (SELECT IDBodega,IDCompania,IDProducto  "
                strSQL += " FROM ConfiguracionSurtidoPC"
                strSQL += " WHERE IDBodega = DAE.IDBodega "
                strSQL += " and IDCompania = DAE.IDCompania"
                strSQL += " and IDProducto = DAE.IDProducto))) "
                strSQL += " GROUP BY DAE.IDDocumentoSalida,DAE.IDDetalleSalida,DAE.IDSubDetalleSalida, "
                strSQL += " DAE.IDCompania,DAE.IDProducto,DAE.IDEstadoCalidad,DAE.IDTipoContenedor, "
                strSQL += " DAE.IDTipoLote,DAE.Lote,DAE.UnidadXCaja,DAE.CajaXConjunto,CS.SurtidoInterno, P.ProductoActivo "
                strSQL += " ORDER BY DAE.IDDocumentoSalida,DAE.IDDetalleSalida,DAE.IDSubDetalleSalida, "
                strSQL += " DAE.IDCompania,DAE.IDProducto,DAE.IDEstadoCalidad,DAE.IDTipoContenedor, "
                strSQL += " DAE.IDTipoLote,DAE.Lote ASC,DAE.UnidadXCaja,DAE.CajaXConjunto,CS.SurtidoInterno"
            ' Gives the same three totals as PreparaSurtidoDetalles, but for the single output
            ' line picked by IDDocumentoSalida, IDDetalleSalida and IDSubDetalleSalida rather than
            ' for a whole group.
            Case TipoConsulta.PreparaSurtidoDetallesConPeso
                strSQL = " SELECT  DAE.IDDocumentoSalida, DAE.IDDetalleSalida, DAE.IDSubDetalleSalida, DetS.CantidadAsignada AS CantidadAsignadaDS, SUM(DAE.CantidadAsignada) "
                strSQL += " AS CantidadAsignada, SUM(ISNULL(DDTS.CantidadRequerida, 0)) AS CantidadDetalle"
                strSQL += " FROM DetalleAsignaExistencia AS DAE INNER JOIN"
                strSQL += " DetalleSalida AS DetS ON DAE.IDDocumentoSalida = DetS.IDDocumentoSalida AND DAE.IDDetalleSalida = DetS.IDDetalleSalida AND "
                strSQL += " DAE.IDSubDetalleSalida = DetS.IDSubDetalleSalida LEFT OUTER JOIN"
                strSQL += " DesgloseDetalleTareaSurtido AS DDTS ON DetS.IDDocumentoSalida = DDTS.IDDocumentoSalida AND DetS.IDDetalleSalida = DDTS.IDDetalleSalida AND "
                strSQL += " DetS.IDSubDetalleSalida = DDTS.IDSubDetalleSalida"
                strSQL += " WHERE DAE.IDDocumentoSalida = '" & Me.IDDocumentoSalida & "'"
                strSQL += " AND DAE.IDDetalleSalida = " & Me.IDDetalleSalida.ToString
                strSQL += " AND DAE.IDSubDetalleSalida = " & Me.IDSubDetalleSalida.ToString
                strSQL += " GROUP BY DAE.IDDocumentoSalida,DAE.IDDetalleSalida,DAE.IDSubdetalleSalida,DetS.CantidadAsignada"
            ' Finds the assignment rows of one output line that also match a given quality state,
            ' container, lot and pack sizes. The IS NULL branches follow how _Agrega stores empty
            ' values.
            Case TipoConsulta.DesAsignacionParcial
                strSQL = " SELECT IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,"
                strSQL += " IDDetalleAsignaExistencia,IDBodega,IDCompania,IDProducto,IDTipoContenedor,"
                strSQL += " IDEstadoCalidad,IDTipoLote,Lote,UnidadXCaja,CajaXConjunto,CantidadAsignada"
                strSQL += " FROM DetalleAsignaExistencia"

                strSQL += " WHERE IDDocumentoSalida = '" & Me.IDDocumentoSalida & "'" ' CODIGO PARA EL DOCUMENTO DE SALIDA   
                strSQL += " AND IDDetalleSalida = " & Me.IDDetalleSalida.ToString 'CODIGO DETALLE SALIDA
                strSQL += " AND IDSubDetalleSalida = " & Me.IDSubDetalleSalida.ToString 'SUBDETALLE

                'Lo necesario para el desacomodo 
                'The Critical info
                strSQL += " AND IDEstadoCalidad = '" & Me.IDEstadoCalidad & "'" 'Estado de calidad
                ' IDTipoContenedor is an Integer, so comparing it with Nothing compares it with 0.
                ' A value of 0 therefore yields IS NULL.
                If Me.IDTipoContenedor <> Nothing Then 'tipo de CONTENEDOR
                    strSQL += " AND IDTipoContenedor = " & Me.IDTipoContenedor.ToString
                Else
                    strSQL += " AND IDTipoContenedor IS NULL"
                End If

                'Si el producto trae lote interno revisa el 
                '  Lote

                If Me.IDTipoLote <> Nothing And Me.IDTipoLote = "LoteInterno" And Me.Lote <> Nothing Then
                    strSQL += " AND IDTipoLote = '" & Me.IDTipoLote & "'"
                    strSQL += " AND Lote = '" & Me.Lote & "'"
                ElseIf Me.IDTipoLote = Nothing And Me.Lote <> Nothing Then
                    strSQL += " AND IDTipoLote IS NULL"
                    strSQL += " AND Lote = '" & Me.Lote & "'"
                Else
                    strSQL += " AND IDTipoLote IS NULL"
                    strSQL += " AND Lote IS NULL"
                End If

                'Parte Critica             Unidades x Caja
                If UnidadXCaja <> 0 Then  'Es obligatorio si es producto Unitario 
                    strSQL += " AND UnidadXCaja = " & Me.UnidadXCaja.ToString
                Else
                    strSQL += " AND UnidadXCaja IS NULL"
                End If
                'Parte Critica             Cajas x Conjunto
                If CajaXConjunto <> Nothing Then 'Es obligatorio si es producto Unitario 
                    strSQL += " AND CajaXConjunto = " & Me.CajaXConjunto.ToString
                Else
                    strSQL += " AND CajaXConjunto IS NULL "
                End If
        End Select
        Return strSQL
    End Function
    ''' <summary>
    ''' Oracle form of PreparaSurtido only. A row-value IN subquery on DetalleSalida replaces the
    ''' joins. It returns neither SurtidoInterno nor ProductoActivo and applies no Pesar or
    ''' ConfiguracionSurtidoPC filter. For any other TipoConsulta, strSQL is never assigned and the
    ''' function returns Nothing.
    ''' </summary>
    Private Function _CreaCadenaConsulta_ORA(ByVal OpcionConsulta As TipoConsulta) As String
        Dim strSQL As String
        Select Case OpcionConsulta
            Case TipoConsulta.PreparaSurtido
                strSQL = " SELECT IDCompania,IDProducto,IDEstadoCalidad,IDTipoContenedor,"
                strSQL += " IDTipoLote,Lote,UnidadXCaja,CajaXConjunto,"
                strSQL += " SUM(CantidadAsignada) as CantidadAsignada"
                strSQL += " FROM DetalleAsignaExistencia"
                strSQL += " WHERE (IDDocumentoSalida , IDDetalleSalida,IDSubDetalleSalida) IN"
                strSQL += " (SELECT IDDocumentoSalida , IDDetalleSalida,IDSubDetalleSalida"
                strSQL += " FROM DetalleSalida"
                strSQL += " WHERE IDEmbarque = '" & Me.IDEmbarque & "'"
                strSQL += " AND IDDetalleEmbarque = " & Me.IDDetalleEmbarque.ToString
                strSQL += " AND SecuenciaCarga = " & Me.SecuenciaCarga.ToString & ")"
                strSQL += " GROUP BY IDCompania,IDProducto,IDEstadoCalidad,IDTipoContenedor,IDTipoLote,Lote,UnidadXCaja,CajaXConjunto"
                strSQL += " ORDER BY IDCompania,IDProducto,IDEstadoCalidad,IDTipoContenedor,IDTipoLote,Lote ASC,UnidadXCaja,CajaXConjunto"
        End Select
        Return strSQL
    End Function
    ''' <summary>
    ''' Builds text identical to the Oracle builder, using the same filters. It likewise returns
    ''' Nothing for every TipoConsulta except PreparaSurtido.
    ''' </summary>
    Private Function _CreaCadenaConsulta_DB2(ByVal OpcionConsulta As TipoConsulta) As String
        Dim strSQL As String
        Select Case OpcionConsulta
            Case TipoConsulta.PreparaSurtido
                strSQL = " SELECT IDCompania,IDProducto,IDEstadoCalidad,IDTipoContenedor,"
                strSQL += " IDTipoLote,Lote,UnidadXCaja,CajaXConjunto,"
                strSQL += " SUM(CantidadAsignada) as CantidadAsignada"
                strSQL += " FROM DetalleAsignaExistencia"
                strSQL += " WHERE (IDDocumentoSalida , IDDetalleSalida,IDSubDetalleSalida) IN"
                strSQL += " (SELECT IDDocumentoSalida , IDDetalleSalida,IDSubDetalleSalida"
                strSQL += " FROM DetalleSalida"
                strSQL += " WHERE IDEmbarque = '" & Me.IDEmbarque & "'"
                strSQL += " AND IDDetalleEmbarque = " & Me.IDDetalleEmbarque.ToString
                strSQL += " AND SecuenciaCarga = " & Me.SecuenciaCarga.ToString & ")"
                strSQL += " GROUP BY IDCompania,IDProducto,IDEstadoCalidad,IDTipoContenedor,IDTipoLote,Lote,UnidadXCaja,CajaXConjunto"
                strSQL += " ORDER BY IDCompania,IDProducto,IDEstadoCalidad,IDTipoContenedor,IDTipoLote,Lote ASC,UnidadXCaja,CajaXConjunto"
        End Select
        Return strSQL
    End Function
    ''' <summary>
    ''' Reads the first value of the strDB application setting and picks the matching builder for
    ''' "SQL", "ORA" or "DB2". Any other value leaves the text Nothing. If the key is missing,
    ''' GetValues returns Nothing and the GetValue call on it throws.
    ''' </summary>
    Private Function _CreaCadenaConsulta(ByVal OpcionConsulta As TipoConsulta) As String
        Dim strPROVEEDOR As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0)
        Dim strSQL As String
        Select Case strPROVEEDOR
            Case "SQL"
                strSQL = _CreaCadenaConsulta_SQL(OpcionConsulta)
            Case "ORA"
                strSQL = _CreaCadenaConsulta_ORA(OpcionConsulta)
            Case "DB2"
                strSQL = _CreaCadenaConsulta_DB2(OpcionConsulta)
        End Select
        Return strSQL
    End Function
    Private Function _Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        ' TipoDB always receives "strConnSQL" here. Only the SQL text changes with the strDB
        ' setting.
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String = _CreaCadenaConsulta(OpcionConsulta)
        If _EsTransaccion Then
            Dim dtsDetalleAsignaExistencia As DataSet = objDB.SeleccionaDB(strSQL, "DetalleAsignaExistencia", Me.Comando)
            _Selecciona = dtsDetalleAsignaExistencia
        Else
            Dim dtsDetalleAsignaExistencia As DataSet = objDB.SeleccionaDB(strSQL, "DetalleAsignaExistencia")
            _Selecciona = dtsDetalleAsignaExistencia
        End If
        Me._Err = objDB.Err
        Me._ErrorStr = objDB.ErrorStr
    End Function
    ''' <summary>
    ''' Returns the rows matching all four key fields. SeleccionaProceso calls this method and reads
    ''' only the first row of the first table.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        strSQL = " SELECT IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,"
        strSQL += " IDDetalleAsignaExistencia,IDBodega,IDCompania,IDProducto,IDTipoContenedor,"
        strSQL += " IDEstadoCalidad,IDTipoLote,Lote,UnidadXCaja,CajaXConjunto,CantidadAsignada"
        strSQL += " FROM DetalleAsignaExistencia"
        strSQL += " WHERE IDDocumentoSalida = '" & Me.IDDocumentoSalida & "'"
        strSQL += "   AND IDDetalleSalida = " & Me.IDDetalleSalida.ToString
        strSQL += "   AND IDSubDetalleSalida = " & Me.IDSubDetalleSalida.ToString
        strSQL += "   AND IDDetalleAsignaExistencia = " & Me.IDDetalleAsignaExistencia.ToString
        If _EsTransaccion Then
            Dim dtsDetalleAsignaExistencia As DataSet = objDB.SeleccionaDB(strSQL, "DetalleAsignaExistencia", Me.Comando)
            _SeleccionaLlave = dtsDetalleAsignaExistencia
        Else
            Dim dtsDetalleAsignaExistencia As DataSet = objDB.SeleccionaDB(strSQL, "DetalleAsignaExistencia")
            _SeleccionaLlave = dtsDetalleAsignaExistencia
        End If
        Me._Err = objDB.Err
        Me._ErrorStr = objDB.ErrorStr
    End Function
    ''' <summary>
    ''' Builds the same unfiltered query and the same ordering rule as the parameterless Selecciona.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        strSQL = " SELECT IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,"
        strSQL += " IDDetalleAsignaExistencia,IDBodega,IDCompania,IDProducto,IDTipoContenedor,"
        strSQL += " IDEstadoCalidad,IDTipoLote,Lote,UnidadXCaja,CajaXConjunto,CantidadAsignada"
        strSQL += " FROM DetalleAsignaExistencia"
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            strSQL += " ORDER BY IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,IDDetalleAsignaExistencia"
        Else
            strSQL += " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
        End If
        If _EsTransaccion Then
            Dim dtsDetalleAsignaExistencia As DataSet = objDB.SeleccionaDB(strSQL, "DetalleAsignaExistencia", Me.Comando)
            _SeleccionaBusca = dtsDetalleAsignaExistencia
        Else
            Dim dtsDetalleAsignaExistencia As DataSet = objDB.SeleccionaDB(strSQL, "DetalleAsignaExistencia")
            _SeleccionaBusca = dtsDetalleAsignaExistencia
        End If
        Me._Err = objDB.Err
        Me._ErrorStr = objDB.ErrorStr
    End Function
    ''' <summary>
    ''' Loads every table-column property, key included, from the row found by the four key fields.
    ''' IDEmbarque, IDDetalleEmbarque, SecuenciaCarga and SurtidoInterno keep their earlier values.
    ''' If no row is found, it sets _Err and appends the key values to _ErrorStr.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim dtsDetalleAsignaExistencia As DataSet = _SeleccionaLlave()
        Dim dtbDetalleAsignaExistencia As DataTable
        ' If the query failed, no row is read and the properties keep their earlier values; _Err
        ' already holds the data object's error.
        If Not _Err Then
            dtbDetalleAsignaExistencia = dtsDetalleAsignaExistencia.Tables(0)
            If dtbDetalleAsignaExistencia.Rows.Count > 0 Then
                ' IIf evaluates both arguments, so the column is read even when it is null. The
                ' IsNull check only decides which value is assigned, and for numeric properties
                ' Nothing becomes 0.
                Me.IDDocumentoSalida = IIf(dtbDetalleAsignaExistencia.Rows(0).IsNull("IDDocumentoSalida"), Nothing, dtbDetalleAsignaExistencia.Rows(0)("IDDocumentoSalida"))
                Me.IDDetalleSalida = IIf(dtbDetalleAsignaExistencia.Rows(0).IsNull("IDDetalleSalida"), Nothing, dtbDetalleAsignaExistencia.Rows(0)("IDDetalleSalida"))
                Me.IDSubDetalleSalida = IIf(dtbDetalleAsignaExistencia.Rows(0).IsNull("IDSubDetalleSalida"), Nothing, dtbDetalleAsignaExistencia.Rows(0)("IDSubDetalleSalida"))
                Me.IDDetalleAsignaExistencia = IIf(dtbDetalleAsignaExistencia.Rows(0).IsNull("IDDetalleAsignaExistencia"), Nothing, dtbDetalleAsignaExistencia.Rows(0)("IDDetalleAsignaExistencia"))
                Me.IDBodega = IIf(dtbDetalleAsignaExistencia.Rows(0).IsNull("IDBodega"), Nothing, dtbDetalleAsignaExistencia.Rows(0)("IDBodega"))
                Me.IDCompania = IIf(dtbDetalleAsignaExistencia.Rows(0).IsNull("IDCompania"), Nothing, dtbDetalleAsignaExistencia.Rows(0)("IDCompania"))
                Me.IDProducto = IIf(dtbDetalleAsignaExistencia.Rows(0).IsNull("IDProducto"), Nothing, dtbDetalleAsignaExistencia.Rows(0)("IDProducto"))
                Me.IDTipoContenedor = IIf(dtbDetalleAsignaExistencia.Rows(0).IsNull("IDTipoContenedor"), Nothing, dtbDetalleAsignaExistencia.Rows(0)("IDTipoContenedor"))
                Me.IDEstadoCalidad = IIf(dtbDetalleAsignaExistencia.Rows(0).IsNull("IDEstadoCalidad"), Nothing, dtbDetalleAsignaExistencia.Rows(0)("IDEstadoCalidad"))
                Me.IDTipoLote = IIf(dtbDetalleAsignaExistencia.Rows(0).IsNull("IDTipoLote"), Nothing, dtbDetalleAsignaExistencia.Rows(0)("IDTipoLote"))
                Me.Lote = IIf(dtbDetalleAsignaExistencia.Rows(0).IsNull("Lote"), Nothing, dtbDetalleAsignaExistencia.Rows(0)("Lote"))
                ' Assigning through the property rounds the loaded value to nDECIMALES places, so
                ' it can differ from the stored column.
                Me.UnidadXCaja = IIf(dtbDetalleAsignaExistencia.Rows(0).IsNull("UnidadXCaja"), Nothing, dtbDetalleAsignaExistencia.Rows(0)("UnidadXCaja"))
                Me.CajaXConjunto = IIf(dtbDetalleAsignaExistencia.Rows(0).IsNull("CajaXConjunto"), Nothing, dtbDetalleAsignaExistencia.Rows(0)("CajaXConjunto"))
                Me.CantidadAsignada = IIf(dtbDetalleAsignaExistencia.Rows(0).IsNull("CantidadAsignada"), Nothing, dtbDetalleAsignaExistencia.Rows(0)("CantidadAsignada"))
            Else
                ' An empty result is treated as an error, so through _Err the caller can tell a
                ' missing row from a loaded one.
                Me._Err = True
                Me._ErrorStr = "Falta información en la entidad DetalleAsignaExistencia para el IDDocumento,IDDetalleSalida,"
                Me._ErrorStr &= " IDSubDetalleSalida, IDDetalleAsignaExistencia"
                Me._ErrorStr &= Me.IDDocumentoSalida & "," & Me.IDDetalleSalida.ToString & "," & Me.IDSubDetalleSalida
                Me._ErrorStr &= "," & Me.IDDetalleAsignaExistencia
            End If
        End If
        ' The DataSet and its table are disposed once the values are copied into the properties,
        ' which no longer depend on them.
        If dtsDetalleAsignaExistencia IsNot Nothing Then
            dtsDetalleAsignaExistencia.Dispose()
            dtsDetalleAsignaExistencia = Nothing
        End If
        If dtbDetalleAsignaExistencia IsNot Nothing Then
            dtbDetalleAsignaExistencia.Dispose()
            dtbDetalleAsignaExistencia = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Starts with WHERE 1 = 1 so that each optional filter can be appended with AND. Only filters
    ''' that are set are added; 0 for the numeric keys and Nothing or "" for the strings mean any
    ''' value. Example: only IDDocumentoSalida "D1" and IDEstadoCalidad "OK" set give WHERE 1 = 1
    ''' AND IDDocumentoSalida = 'D1' AND IDEstadoCalidad = 'OK'.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        strSQL = " SELECT IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,"
        strSQL += " IDDetalleAsignaExistencia,IDBodega,IDCompania,IDProducto,IDTipoContenedor,"
        strSQL += " IDEstadoCalidad,IDTipoLote,Lote,UnidadXCaja,CajaXConjunto,CantidadAsignada"
        strSQL += " FROM DetalleAsignaExistencia"
        strSQL += " WHERE 1 = 1"
        If Me.IDDocumentoSalida <> Nothing Then
            strSQL += " AND IDDocumentoSalida = '" & Me.IDDocumentoSalida & "'"
        End If
        If Me.IDDetalleSalida <> Nothing Then
            strSQL += " AND IDDetalleSalida = " & Me.IDDetalleSalida.ToString
        End If
        If Me.IDSubDetalleSalida <> Nothing Then
            strSQL += " AND IDSubDetalleSalida = " & Me.IDSubDetalleSalida.ToString
        End If
        If Me.IDEstadoCalidad <> Nothing Then
            strSQL += " AND IDEstadoCalidad = '" & Me.IDEstadoCalidad & "'"
        End If
        ' The default order here has three key fields, not four. Rows of the same output line
        ' therefore come back in no stated order among themselves.
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            strSQL += " ORDER BY IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida"
        Else
            strSQL += " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
        End If
        If _EsTransaccion Then
            Dim dtsDetalleAsignaExistencia As DataSet = objDB.SeleccionaDB(strSQL, "DetalleAsignaExistencia", Me.Comando)
            _SeleccionaBuscaGeneral = dtsDetalleAsignaExistencia
        Else
            Dim dtsDetalleAsignaExistencia As DataSet = objDB.SeleccionaDB(strSQL, "DetalleAsignaExistencia")
            _SeleccionaBuscaGeneral = dtsDetalleAsignaExistencia
        End If
        Me._Err = objDB.Err
        Me._ErrorStr = objDB.ErrorStr
    End Function
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
    End Function
    ''' <summary>
    ''' Sets every property to its type's default: Nothing for strings and 0 for numbers. Comando,
    ''' the transaction flag and the ordering settings are not touched.
    ''' </summary>
    Private Sub _Reinicia()
        Me.IDDocumentoSalida = Nothing
        Me.IDDetalleSalida = Nothing
        Me.IDSubDetalleSalida = Nothing
        Me.IDDetalleAsignaExistencia = Nothing
        Me.IDBodega = Nothing
        Me.IDCompania = Nothing
        Me.IDProducto = Nothing
        Me.IDTipoContenedor = Nothing
        Me.IDEstadoCalidad = Nothing
        Me.IDTipoLote = Nothing
        Me.Lote = Nothing
        Me.UnidadXCaja = Nothing
        Me.CajaXConjunto = Nothing
        Me.CantidadAsignada = Nothing
        Me.IDEmbarque = Nothing
        Me.IDDetalleEmbarque = Nothing
        Me.SecuenciaCarga = Nothing
        Me.SurtidoInterno = Nothing
    End Sub

#End Region

#Region "Metodos Publicos"

    ''' <summary>
    ''' Each public method forwards to its private counterpart with no extra logic. Results and
    ''' error state come entirely from that private method.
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
    ''' <summary>
    ''' Use this overload to add CantidadAsignada to the stored quantity. The parameterless Modifica
    ''' rewrites every non-key column instead.
    ''' </summary>
    Public Sub Modifica(ByVal OpcionModificacion As TipoModificacion)
        _Modifica(OpcionModificacion)
    End Sub
    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function
    ''' <summary>
    ''' Results depend on the strDB setting. With "ORA" or "DB2", only TipoConsulta.PreparaSurtido
    ''' produces SQL text.
    ''' </summary>
    Public Function Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Return _Selecciona(OpcionConsulta)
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
    ''' <summary>
    ''' Fill the four key properties first. Afterwards, check _Err, which is True when no row
    ''' matched.
    ''' </summary>
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub
    ''' <summary>
    ''' Passes the fixed text "Nombre" and the caller's control, by reference, to _ComboBusqueda.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("Nombre", ddlBusqueda)
    End Sub
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function
    ''' <summary>
    ''' Reinicia clears the data properties before reuse, but an instance that had Comando set still
    ''' runs its statements through that command.
    ''' </summary>
    Public Sub Reinicia()
        _Reinicia()
    End Sub

#End Region

#Region "Enumeraciones"

    Private Enum TipoBusqueda As Integer
        IDDocumentoSalida
        IDDetalleSalida
        IDSubDetalleSalida
        IDDetalleAsignaExistencia
        IDBodega
        IDCompania
        IDProducto
        IDTipoContenedor
        IDEstadoCalidad
        IDTipoLote
        Lote
        UnidadXCaja
        CajaXConjunto
        CantidadAsignada
    End Enum
    ''' <summary>
    ''' Option for Modifica(TipoModificacion). Its single member makes the update add
    ''' CantidadAsignada to the stored quantity.
    ''' </summary>
    Public Enum TipoModificacion As Integer
        CantidadAsignada
    End Enum

#End Region

End Class
