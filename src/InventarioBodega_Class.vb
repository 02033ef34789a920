''' <summary>
''' Holds one InventarioBodega stock row, identified by eight key columns, and turns its properties
''' into SQL that inserts, deletes, updates, reads, counts, totals, archives or reports on that
''' stock. A caller sets the properties first and then calls a public method, which forwards to a
''' private worker that concatenates the statement and runs it through the object returned by
''' TipoDB. Once Comando is assigned, every statement runs on that command, and several reads use
''' Conexion when it is assigned. Most database calls copy Err and ErrorStr into _Err and _ErrorStr
''' for the caller to inspect.
''' </summary>
Public Class InventarioBodega_Class
    Inherits EntidadGenerica_Class

    Private Enum TipoBusqueda
        IDBodega
    End Enum

    ''' <summary>
    ''' _CreaCadenaSeleccion maps every member of this enum to the builder that writes its SQL text.
    ''' In each Reporte group, the ConUbicAnden, SinUbicAnden and EnUbicAnden members call one
    ''' shared builder with 1, 2 and 3, and that number only changes which view or function supplies
    ''' the inventory figures. Members take positional values starting at zero, so inserting a
    ''' member in the middle shifts the numbers of every member after it.
    ''' </summary>
    Public Enum TipoConsulta


        'Tipo Consulta Reportes Inventario Disponible por Lote Interno

        ProductoEdoCalidadConUbicAnden
        ProductoMasProductoEdoCalidadConUbicAnden
        ProductoEdoCalidadSinUbicAnden
        ProductoMasProductoEdoCalidadSinUbicAnden
        ProductoEdoCalidadEnUbicAnden
        ProductoMasProductoEdoCalidadEnUbicAnden
        ''' <summary>
        ''' Asignados and InventarioDisponible return ungrouped InventarioBodega rows for one
        ''' bodega, product and quality state. The first keeps rows with Asignado above zero. The
        ''' second keeps rows where Inventario exceeds Asignado.
        ''' </summary>
        Asignados
        InventarioDisponible

        ''' <summary>
        ''' The two Diferencia members read views and return only the groups whose difference is not
        ''' zero. InventarioBodegaDisponible instead returns one row per InventarioBodega record,
        ''' each with its own Disponible.
        ''' </summary>
        DiferenciaInventarioBodega
        DiferenciaAsignadoEnInventarioBodega
        InventarioBodegaDisponible

        'Tipo Consulta Reportes Requeridos
        ReporteRequeridoConUbicAnden
        ReporteRequeridoSinUbicAnden
        ReporteRequeridoEnUbicAnden
        'Tipo Consulta Reportes Surtidos
        ReporteSurtidoConUbicAnden
        ReporteSurtidoSinUbicAnden
        ReporteSurtidoEnUbicAnden
        'Tipo Consulta Reportes Consumidos
        ReporteConsumidoConUbicAnden
        ReporteConsumidoSinUbicAnden
        ReporteConsumidoEnUbicAnden
        'Tipo Consulta Reportes Ajustes
        ReporteAjusteConUbicAnden
        ReporteAjusteSinUbicAnden
        ReporteAjusteEnUbicAnden
        'Tipo Consulta Reportes Producto Mas Requerido
        ReporteProductoMasRequeridoConUbicAnden
        ReporteProductoMasRequeridoSinUbicAnden
        ReporteProductoMasRequeridoEnUbicAnden
        'Tipo Consulta Reportes Producto Mas Surtido
        ReporteProductoMasSurtidoConUbicAnden
        ReporteProductoMasSurtidoSinUbicAnden
        ReporteProductoMasSurtidoEnUbicAnden
        'Tipo Consulta Reportes Producto Mas Consumido
        ReporteProductoMasConsumidoConUbicAnden
        ReporteProductoMasConsumidoSinUbicAnden
        ReporteProductoMasConsumidoEnUbicAnden
        'Tipo Consulta Reportes Producto Mas AJuste
        ReporteProductoMasAjusteConUbicAnden
        ReporteProductoMasAjusteSinUbicAnden
        ReporteProductoMasAjusteEnUbicAnden
        ''' <summary>
        ''' Handled by _ReportePorLoteProveedor, which totals Conjunto quantities by LoteProveedor
        ''' instead of reading InventarioBodega.
        ''' </summary>
        ReportePorLoteProveedor
    End Enum

    ''' <summary>
    ''' Chooses the WHERE clause that _CreaCuentaCondicion writes. CuentaPorLlave matches all eight
    ''' key columns, CuentaPorProducto matches bodega, company and product, and CuentaPorBodega
    ''' matches the bodega alone.
    ''' </summary>
    Public Enum OpcionCuenta
        CuentaPorLlave
        CuentaPorProducto
        CuentaPorBodega
    End Enum

    ''' <summary>
    ''' General overwrites Asignado and Inventario with the property values. Inventario, Asignado
    ''' and InventarioAsignado add the property values to what is already stored, so a negative
    ''' property value subtracts. _Modifica receives the chosen member as an Integer and compares it
    ''' against these values.
    ''' </summary>
    Public Enum TipoModificacion
        General
        Inventario
        Asignado
        InventarioAsignado
    End Enum

    '*****************************************************************************
    ' Define variables privadas de trabajo local
    ' TemplateTableMapping[InventarioBodega, X, X, X, X, X, X, X, X, X]
    '*****************************************************************************
    Private _Comando As Object
    ''' <summary>
    ''' Only the Comando setter sets this to True, and no shown member clears it, Reinicia included.
    ''' After one assignment, every later statement on this instance runs through Comando.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _Conexion As Object
    ''' <summary>
    ''' Only the Conexion setter sets this to True. Reads test it after _EsTransaccion, so an
    ''' assigned Comando takes precedence over an assigned Conexion.
    ''' </summary>
    Private _ConConexion As Boolean = False
    ''' <summary>
    ''' _IDBodega through _UnidadXCaja form the key that _Elimina, _Modifica, _SeleccionaLlave and
    ''' CuentaPorLlave match in full, writing whatever the fields hold, zeros included. The search,
    ''' total and report builders treat zero or Nothing in these fields as "no filter" instead.
    ''' </summary>
    Private _IDBodega As Integer

    Private _IDCompania As Integer
    Private _IDProducto As String
    Private _IDTipoContenedor As Integer
    Private _IDEstadoCalidad As String
    Private _LoteInterno As String
    Private _CajaXConjunto As Integer
    Private _UnidadXCaja As Double
    ''' <summary>
    ''' Asignado and Inventario are the two quantities of a row. The queries here that compute
    ''' Disponible take Inventario minus Asignado: 10 in inventory with 3 assigned leaves 7
    ''' available.
    ''' </summary>
    Private _Asignado As Double
    Private _Inventario As Double

    '********************************
    'Campos Para Reportes Y Consultas
    '********************************
    Private _FechaHoraInicial As Date
    Private _FechaHoraFinal As Date
    ''' <summary>
    ''' Product classification filters for the report builders. Zero, the unset value, adds no
    ''' condition. Any other value adds an equality test on the matching Producto column or view
    ''' column.
    ''' </summary>
    Private _IDTipoProducto As Integer
    Private _IDDivisionProducto As Integer
    Private _IDGrupoProducto As Integer
    Private _IDFamiliaProducto As Integer
    Private _IDLineaVenta As Integer
    ''' <summary>
    ''' _IDOrigen and _IDDestino are read only by the Reporte builders. Each adds an equality test
    ''' on the movement source when it is not Nothing.
    ''' </summary>
    Private _IDOrigen As String
    Private _IDDestino As String
    ''' <summary>
    ''' Written into every UsuarioBodegaCompania subquery in this class. That subquery limits report
    ''' rows to bodegas linked to this user for the current IDCompania.
    ''' </summary>
    Private _IDUsuario As String
    ''' <summary>
    ''' Each of the six Con/Sin flags adds one condition when True, and they can be combined.
    ''' Pairing a Con flag with its own Sin flag asks for a value both above zero and equal to zero,
    ''' so no row passes. In the ProductoMas builders the flags also decide whether the zero-row
    ''' block is included.
    ''' </summary>
    Private _ConInventario As Boolean
    Private _SinInventario As Boolean
    Private _ConDisponible As Boolean
    Private _SinDisponible As Boolean
    Private _ConAsignado As Boolean
    Private _SinAsignado As Boolean
    ''' <summary>
    ''' Appended after NOT IN exactly as given, and only by _ProductoEdoCalidadSinUbicAnden. It must
    ''' already be a parenthesized list of quoted product ids, such as ('A1','B2').
    ''' </summary>
    Private _lstProductosSel As String
    '********************************
    '*****************************************************************************
    ' Define las propiedades de acceso a las Clases
    '*****************************************************************************
    Public Property Comando() As Object
        Get
            Return (_Comando)
        End Get
        Set(Value As Object)
            _Comando = Value
            ' Assigning anything here, Nothing included, marks the instance as transactional. No
            ' other member of the class resets that mark.
            _EsTransaccion = True
        End Set
    End Property

    Public Property Conexion() As Object
        Get
            Return (_Conexion)
        End Get
        Set(Value As Object)
            _Conexion = Value
            ' Assigning here marks the instance as having a connection. _Selecciona,
            ' _SeleccionaLlave, the two search methods and _CuentaPorCondicion then read through
            ' it whenever no Comando was set.
            _ConConexion = True
        End Set
    End Property
    Public Property IDBodega() As Integer
        Get
            Return (_IDBodega)
        End Get
        Set(Value As Integer)
            _IDBodega = Value
        End Set
    End Property

    Public Property IDCompania() As Integer
        Get
            Return (_IDCompania)
        End Get
        Set(Value As Integer)
            _IDCompania = Value
        End Set
    End Property
    Public Property IDProducto() As String
        Get
            Return (_IDProducto)
        End Get
        Set(Value As String)
            _IDProducto = Value
        End Set
    End Property

    Public Property IDTipoContenedor() As Integer
        Get
            Return (_IDTipoContenedor)
        End Get
        Set(Value As Integer)
            _IDTipoContenedor = Value
        End Set
    End Property
    Public Property IDEstadoCalidad() As String
        Get
            Return (_IDEstadoCalidad)
        End Get
        Set(Value As String)
            _IDEstadoCalidad = Value
        End Set
    End Property

    Public Property LoteInterno() As String
        Get
            Return (_LoteInterno)
        End Get
        Set(Value As String)
            _LoteInterno = Value
        End Set
    End Property
    Public Property CajaXConjunto() As Integer
        Get
            Return (_CajaXConjunto)
        End Get
        Set(Value As Integer)
            _CajaXConjunto = Value
        End Set
    End Property
    Public Property UnidadXCaja() As Double
        Get
            ' Rounded on both set and get with Math.Round's default round-half-to-even rule, so
            ' the text placed in SQL keys carries at most nDECIMALES decimals. For example, with
            ' nDECIMALES = 2, assigning 0.125 stores 0.12.
            Return (Math.Round(_UnidadXCaja, nDECIMALES))
        End Get
        Set(Value As Double)
            _UnidadXCaja = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    Public Property Asignado() As Double
        Get
            ' Rounded the same way. The deltas _Modifica adds and the totals _Agrega writes
            ' therefore carry at most nDECIMALES decimals.
            Return (Math.Round(_Asignado, nDECIMALES))
        End Get
        Set(Value As Double)
            _Asignado = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    Public Property Inventario() As Double
        Get
            ' Same rounding. Values that _SeleccionaProceso copies from a database row pass
            ' through this setter and are rounded as well.
            Return (Math.Round(_Inventario, nDECIMALES))
        End Get
        Set(Value As Double)
            _Inventario = Math.Round(Value, nDECIMALES)
        End Set
    End Property
    '************************************************
    ' Propiedades Para Reportes Y Consultas
    '************************************************
    Public Property FechaHoraInicial() As Date
        Get
            Return (_FechaHoraInicial)
        End Get
        Set(Value As Date)
            _FechaHoraInicial = Value
        End Set
    End Property

    Public Property FechaHoraFinal() As Date
        Get
            Return (_FechaHoraFinal)
        End Get
        Set(Value As Date)
            _FechaHoraFinal = Value
        End Set
    End Property

    Public Property IDTipoProducto() As Integer
        Get
            Return (_IDTipoProducto)
        End Get
        Set(Value As Integer)
            _IDTipoProducto = Value
        End Set
    End Property

    Public Property IDDivisionProducto() As Integer
        Get
            Return (_IDDivisionProducto)
        End Get
        Set(Value As Integer)
            _IDDivisionProducto = Value
        End Set
    End Property

    Public Property IDGrupoProducto() As Integer
        Get
            Return (_IDGrupoProducto)
        End Get
        Set(Value As Integer)
            _IDGrupoProducto = Value
        End Set
    End Property

    Public Property IDFamiliaProducto() As Integer
        Get
            Return (_IDFamiliaProducto)
        End Get
        Set(Value As Integer)
            _IDFamiliaProducto = Value
        End Set
    End Property

    Public Property IDLineaVenta() As Integer
        Get
            Return (_IDLineaVenta)
        End Get
        Set(Value As Integer)
            _IDLineaVenta = Value
        End Set
    End Property

    Public Property IDOrigen() As String
        Get
            Return (_IDOrigen)
        End Get
        Set(Value As String)
            _IDOrigen = Value
        End Set
    End Property

    Public Property IDDestino() As String
        Get
            Return (_IDDestino)
        End Get
        Set(Value As String)
            _IDDestino = Value
        End Set
    End Property

    Public Property IDUsuario() As String
        Get
            Return (_IDUsuario)
        End Get
        Set(Value As String)
            _IDUsuario = Value
        End Set
    End Property

    Public Property ConInventario() As Boolean
        Get
            Return (_ConInventario)
        End Get
        Set(Value As Boolean)
            _ConInventario = Value
        End Set
    End Property

    Public Property SinInventario() As Boolean
        Get
            Return (_SinInventario)
        End Get
        Set(Value As Boolean)
            _SinInventario = Value
        End Set
    End Property

    Public Property ConAsignado() As Boolean
        Get
            Return (_ConAsignado)
        End Get
        Set(Value As Boolean)
            _ConAsignado = Value
        End Set
    End Property

    Public Property SinAsignado() As Boolean
        Get
            Return (_SinAsignado)
        End Get
        Set(Value As Boolean)
            _SinAsignado = Value
        End Set
    End Property

    Public Property ConDisponible() As Boolean
        Get
            Return (_ConDisponible)
        End Get
        Set(Value As Boolean)
            _ConDisponible = Value
        End Set
    End Property

    Public Property SinDisponible() As Boolean
        Get
            Return (_SinDisponible)
        End Get
        Set(Value As Boolean)
            _SinDisponible = Value
        End Set
    End Property

    Public Property lstProductosSel() As String
        Get
            Return (_lstProductosSel)
        End Get
        Set(Value As String)
            _lstProductosSel = Value
        End Set
    End Property

    '***********************
    'Fin Propiedades De Reportes Y Consultas
    '***********************
    '*****************************************************************************
    ' Define los métodos de la clase
    'Templates, Plantillas: [Agrega], [Elimina], [Modifica], [Selecciona]
    '*****************************************************************************
    Private Function SqlTexto(ByVal Valor As String) As String
        ' Doubles every single quote so the value stays inside the quoted SQL literal it is placed
        ' in; O'Neil becomes O''Neil. Nothing is returned as is, and the & operator then adds no
        ' characters for it. Percent and underscore are left untouched, so inside the LIKE filters
        ' they still act as wildcards.
        If Valor Is Nothing Then Return Valor
        Return Valor.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Writes one INSERT that lists all ten columns in a fixed order. The three text keys go
    ''' through SqlTexto inside quotes, and the numeric values are written with ToString. The
    ''' statement runs on Comando when one was assigned and otherwise through EjecutaDB's
    ''' single-argument form. Conexion is not consulted.
    ''' </summary>
    Private Sub _Agrega()
        Dim strConnSQL As Object
        Dim strSQL As String

        ' Declared As Object, so EjecutaDB, SeleccionaDB, Err and ErrorStr are bound at run time.
        ' A misspelled member therefore fails only when this line actually runs.
        strConnSQL = TipoDB("strConnSQL")

        strSQL = "INSERT INTO InventarioBodega (IDBodega, IDCompania, IDProducto, IDTipoContenedor,"
        strSQL = strSQL & " IDEstadoCalidad, LoteInterno, CajaXConjunto, UnidadXCaja, Asignado, Inventario)"
        strSQL = strSQL & " VALUES(" & IDBodega.ToString & "," & IDCompania.ToString & ",'" & SqlTexto(IDProducto) & "',"
        strSQL = strSQL & IDTipoContenedor.ToString & ",'" & SqlTexto(IDEstadoCalidad) & "','" & SqlTexto(LoteInterno) & "',"
        strSQL = strSQL & CajaXConjunto.ToString & ","
        ' Read through the property, so the rounded value is written. Later key lookups compare
        ' against that same text.
        strSQL = strSQL & UnidadXCaja.ToString & ","
        strSQL = strSQL & Asignado.ToString & ","
        strSQL = strSQL & Inventario.ToString & ")"

        If _EsTransaccion = True Then
            strConnSQL.EjecutaDB(strSQL, Comando)
        Else
            strConnSQL.EjecutaDB(strSQL)
        End If


        ' Any failure reaches the caller only through _Err and _ErrorStr, which must be checked
        ' after Agrega returns.
        _Err = strConnSQL.Err
        _ErrorStr = strConnSQL.ErrorStr
    End Sub

    ''' <summary>
    ''' Deletes the rows equal to the current values on all eight key columns. If no row matches,
    ''' the DELETE simply affects nothing and no error is reported for that.
    ''' </summary>
    Private Sub _Elimina()
        Dim strConnSQL As Object
        Dim strSQL As String

        strConnSQL = TipoDB("strConnSQL")

        strSQL = "DELETE FROM InventarioBodega"
        strSQL = strSQL & " WHERE IDBodega = " & IDBodega.ToString & " AND IDCompania = " & IDCompania.ToString
        strSQL = strSQL & " AND IDProducto = '" & SqlTexto(IDProducto) & "'" & " AND IDTipoContenedor = " & IDTipoContenedor.ToString
        strSQL = strSQL & " AND IDEstadoCalidad = '" & SqlTexto(IDEstadoCalidad) & "'"
        ' LoteInterno must hold a value, because ToString is called on it before SqlTexto runs.
        strSQL = strSQL & " AND LoteInterno = '" & SqlTexto(LoteInterno.ToString) & "'"
        strSQL = strSQL & " AND CajaXConjunto = " & CajaXConjunto.ToString
        ' UnidadXCaja is a Double compared by equality. It must hold exactly the rounded value
        ' that was stored, or the row is not matched.
        strSQL = strSQL & " AND UnidadXCaja = " & UnidadXCaja.ToString


        ' Same routing as _Agrega: Comando when assigned, otherwise the default path.
        If _EsTransaccion = True Then
            strConnSQL.EjecutaDB(strSQL, Comando)
        Else
            strConnSQL.EjecutaDB(strSQL)
        End If

        _Err = strConnSQL.Err
        _ErrorStr = strConnSQL.ErrorStr
    End Sub

    ''' <summary>
    ''' Builds one UPDATE whose SET list depends on TipoModificacion and whose WHERE clause matches
    ''' all eight key columns, so only rows with that exact key change.
    ''' </summary>
    Private Sub _Modifica(ByVal TipoModificacion As Integer)
        Dim strConnSQL As Object
        Dim strSQL As String

        strConnSQL = TipoDB("strConnSQL")

        ' Each Case fragment below begins with a space so it stays separated from SET.
        strSQL = "UPDATE InventarioBodega SET "
        ' A value outside the four members adds no assignment and leaves SET directly before
        ' WHERE. The database then rejects the statement, and the failure arrives through _Err.
        Select Case TipoModificacion
            ' Qualified with the class name because the parameter of the same name hides the enum
            ' inside this method.
            Case InventarioBodega_Class.TipoModificacion.General
                strSQL = strSQL & " Asignado = " & Asignado.ToString & ","
                ' Replaces both stored quantities with the property values instead of adjusting
                ' them.
                strSQL = strSQL & " Inventario = " & Inventario.ToString
            Case InventarioBodega_Class.TipoModificacion.Inventario
                ' Adds to the stored value instead of replacing it. With 10 stored and Inventario
                ' set to -3, the text becomes Inventario = Inventario + -3 and the row ends at 7.
                strSQL = strSQL & " Inventario = Inventario + " & Inventario.ToString
            Case InventarioBodega_Class.TipoModificacion.Asignado
                ' Only Asignado changes here, so whatever the Inventario property holds is
                ' ignored.
                strSQL = strSQL & " Asignado = Asignado + " & Asignado.ToString
            Case InventarioBodega_Class.TipoModificacion.InventarioAsignado
                ' Both columns move by the property values in one statement. Asignado +2 and
                ' Inventario +5 applied to a stored 3 and 10 give 5 and 15.
                strSQL = strSQL & " Asignado = Asignado + " & Asignado.ToString & ","
                strSQL = strSQL & " Inventario = Inventario + " & Inventario.ToString
        End Select
        ' The same eight-column condition as _Elimina, built from the same properties.
        strSQL = strSQL & " WHERE IDBodega = " & IDBodega.ToString & " AND IDCompania = " & IDCompania.ToString
        strSQL = strSQL & " AND IDProducto = '" & SqlTexto(IDProducto) & "'" & " AND IDTipoContenedor = " & IDTipoContenedor.ToString
        strSQL = strSQL & " AND IDEstadoCalidad = '" & SqlTexto(IDEstadoCalidad) & "'"
        strSQL = strSQL & " AND LoteInterno = '" & SqlTexto(LoteInterno.ToString) & "'"
        strSQL = strSQL & " AND CajaXConjunto = " & CajaXConjunto.ToString
        strSQL = strSQL & " AND UnidadXCaja = " & UnidadXCaja.ToString


        If _EsTransaccion = True Then
            strConnSQL.EjecutaDB(strSQL, Comando)
        Else
            strConnSQL.EjecutaDB(strSQL)
        End If

        _Err = strConnSQL.Err
        _ErrorStr = strConnSQL.ErrorStr
    End Sub

    ''' <summary>
    ''' Lists InventarioBodega rows joined to Producto, TipoContenedor and EstadoCalidad through
    ''' conditions in the WHERE clause. A row whose product, container type or quality state has no
    ''' match is left out of the result.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim strConnSQL As Object
        Dim strSQL As String
        Dim dts As DataSet

        strConnSQL = TipoDB("strConnSQL")

        strSQL = "SELECT IB.IDBodega, IB.IDCompania, IB.IDProducto, P.Nombre NombreP,"
        strSQL = strSQL & " IB.IDTipoContenedor, TC.Nombre NombreTC, IB.IDEstadoCalidad,"
        strSQL = strSQL & " EC.Nombre NombreEC, LoteInterno, CajaXConjunto, UnidadXCaja,"
        strSQL = strSQL & " Asignado, Inventario"
        strSQL = strSQL & " FROM InventarioBodega IB, Producto P, TipoContenedor TC, EstadoCalidad EC"
        strSQL = strSQL & " WHERE IB.IDCompania = P.IDCompania"
        strSQL = strSQL & " AND IB.IDProducto = P.IDProducto"
        strSQL = strSQL & " AND IB.IDTipoContenedor = TC.IDTipoContenedor"
        strSQL = strSQL & " AND IB.IDEstadoCalidad = EC.IDEstadoCalidad"
        ' IDCompania zero skips the company filter and returns every company. No other key
        ' property narrows this query.
        If IDCompania <> 0 Then
            strSQL = strSQL & " AND IB.IDCompania = " & IDCompania.ToString
        End If
        ' The default order is used when either CampoOrdena or TipoOrdena is Nothing. VB's =
        ' Nothing test also holds for a zero-length string. Or evaluates both sides, which is
        ' harmless here.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL = strSQL & " ORDER BY IB.IDBodega, IB.IDCompania, IB.IDProducto, IB.IDTipoContenedor, " _
                     & "IB.IDEstadoCalidad, LoteInterno, CajaXConjunto, UnidadXCaja"
        Else
            ' Both values are inserted as given, so CampoOrdena must name a column or alias this
            ' SELECT exposes, and TipoOrdena must be a direction the database accepts.
            strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        ' Read routing in precedence order: Comando, then Conexion, then the default path with no
        ' third argument.
        If _EsTransaccion = True Then
            dts = strConnSQL.SeleccionaDB(strSQL, "InventarioBodega", Comando)
        ElseIf _ConConexion Then
            dts = strConnSQL.SeleccionaDB(strSQL, "InventarioBodega", Conexion)
        Else
            dts = strConnSQL.SeleccionaDB(strSQL, "InventarioBodega")
        End If

        ' The DataSet is returned whatever the error state, so callers should test _Err before
        ' reading its tables.
        _Err = strConnSQL.Err
        _ErrorStr = strConnSQL.ErrorStr

        Return (dts)
    End Function

    ''' <summary>
    ''' Totals Conjunto.Cantidad per bodega, company, product, quality state and supplier lot. Any
    ''' conjunto that appears in ConjuntoTarea with IDTipoTarea 1 or 13 is skipped. IDCompania and
    ''' IDBodega are written unconditionally here, so zero is matched literally and does not mean
    ''' "all".
    ''' </summary>
    Private Function _ReportePorLoteProveedor() As String
        CadenaOuter()
        Dim strSQL As String
        ' IsNull folds a NULL LoteProveedor into the same group as a blank one. The identical
        ' expression is repeated in GROUP BY and ORDER BY so the grouped query stays valid.
        strSQL = "SELECT C.IDBodega,C.IDCompania,C.IDProducto,P.Nombre NombreProducto,C.IDEstadoCalidad"
        ' The vbTab supplies the whitespace that these joined fragments lack at their start.
        strSQL += vbTab & ",E.Nombre NombreEstadoCalidad,IsNull(C.LoteProveedor,'')LoteProveedor,SUM(C.Cantidad)Cantidad"
        ' NOLOCK reads without taking shared locks, so the totals can include rows from
        ' transactions that have not yet committed.
        strSQL += " FROM Conjunto C(NOLOCK)"
        strSQL += vbTab & "INNER JOIN Producto P(NOLOCK)ON C.IDCompania=P.IDCompania AND C.IDProducto=P.IDProducto"
        strSQL += vbTab & "INNER JOIN EstadoCalidad E(NOLOCK)ON C.IDEstadoCalidad = E.IDEstadoCalidad"
        strSQL += " WHERE C.IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea(NOLOCK)WHERE IDTipoTarea IN(1,13))"
        strSQL += "   And C.IDCompania=" & IDCompania
        strSQL += "   And C.IDBodega=" & IDBodega
        ' IDProducto is matched exactly here, not by prefix as in the inventory reports.
        ' IDEstadoCalidad also uses plain equality.
        If IDProducto <> Nothing Then strSQL += "   And C.IDProducto='" & SqlTexto(IDProducto) & "' "
        If IDEstadoCalidad <> Nothing Then strSQL += "   And C.IDEstadoCalidad='" & SqlTexto(IDEstadoCalidad) & "'"
        strSQL += " GROUP BY C.IDBodega, C.IDCompania, C.IDProducto, P.Nombre, C.IDEstadoCalidad, E.Nombre,IsNull(C.LoteProveedor,'')"
        ' The order is fixed by supplier lot. CampoOrdena and TipoOrdena are not consulted by this
        ' report.
        strSQL += " ORDER BY IsNull(C.LoteProveedor,'')"

        Return (strSQL)
    End Function
    ''' <summary>
    ''' Totals InventarioBodega per bodega, company, product and quality state, merging container
    ''' types, lots and pack sizes into one row each. Example: two rows of one product with
    ''' Inventario 10 and 4 and Asignado 3 and 4 give Inventario 14, Asignado 7, Disponible 7.
    ''' </summary>
    Private Function _ProductoEdoCalidadConUbicAnden() As String
        'Consulta Para Reporte De Inventario Disponible Por Lote Interno
        CadenaOuter()
        Dim strSQL As String

        strSQL = "SELECT IB.IDBodega,B.Nombre as NombreB, IB.IDCompania, IB.IDProducto, P.Nombre as NombreP,"
        strSQL = strSQL & " IB.IDEstadoCalidad, EC.Nombre as NombreEC,"
        strSQL = strSQL & " SUM(Inventario) AS Inventario, SUM(Asignado) AS Asignado,"
        strSQL = strSQL & " SUM(Inventario) - SUM(Asignado) AS Disponible"
        ' TipoProducto and LineaVenta are inner joins, so products lacking either drop out.
        ' DivisionProducto, GrupoProducto and FamiliaProducto are outer joins, so a missing
        ' classification does not remove a product.
        strSQL = strSQL & " FROM InventarioBodega AS IB INNER JOIN"
        strSQL = strSQL & " Bodega AS B ON IB.IDBodega = B.IDBodega INNER JOIN"
        strSQL = strSQL & " Producto AS P ON IB.IDCompania = P.IDCompania AND IB.IDProducto = P.IDProducto INNER JOIN"
        strSQL = strSQL & " EstadoCalidad AS EC ON IB.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN"
        strSQL = strSQL & " TipoProducto AS TP ON P.IDTipoProducto = TP.IDTipoProducto LEFT OUTER JOIN"
        strSQL = strSQL & " DivisionProducto AS DP ON P.IDDivisionProducto = DP.IDDivisionProducto LEFT OUTER JOIN"
        strSQL = strSQL & " GrupoProducto AS GP ON P.IDGrupoProducto = GP.IDGrupoProducto LEFT OUTER JOIN"
        strSQL = strSQL & " FamiliaProducto AS FP ON P.IDFamiliaProducto = FP.IDFamiliaProducto INNER JOIN"
        strSQL = strSQL & " LineaVenta AS LV ON P.IDLineaVenta = LV.IDLineaVenta"
        ' Company is required. Zero would match only rows actually stored with IDCompania 0.
        strSQL = strSQL & " WHERE IB.IDCompania = " & IDCompania.ToString
        ' The flags test each InventarioBodega row before grouping, not the group totals. With
        ' ConDisponible, a row holding 4 with 4 assigned is excluded while a row holding 10 with 3
        ' assigned contributes, so the group shows 10, 3 and 7.
        If ConInventario = True Then
            strSQL = strSQL & " AND Inventario > 0"
        End If
        If SinInventario = True Then
            strSQL = strSQL & " AND Inventario = 0"
        End If
        If ConAsignado = True Then
            strSQL = strSQL & " AND Asignado > 0"
        End If
        If SinAsignado = True Then
            strSQL = strSQL & " AND Asignado = 0"
        End If
        If ConDisponible = True Then
            strSQL = strSQL & " AND Inventario - Asignado > 0"
        End If
        If SinDisponible = True Then
            strSQL = strSQL & " AND Inventario - Asignado = 0"
        End If
        ' Added unconditionally, so a user without UsuarioBodegaCompania rows for this company
        ' gets an empty report.
        strSQL = strSQL & " AND IB.IDBodega IN (SELECT IDBodega FROM UsuarioBodegaCompania"
        strSQL = strSQL & " WHERE IDCompania = " & IDCompania.ToString
        strSQL = strSQL & " AND IDUsuario = '" & SqlTexto(IDUsuario) & "')"

        ' IDBodega zero leaves every bodega the user may see.
        If IDBodega <> 0 Then
            strSQL = strSQL & " AND IB.IDBodega = " & IDBodega.ToString
        End If
        ' Prefix match: an IDProducto of AB selects AB, AB1 and ABC alike.
        If IDProducto <> Nothing Then
            strSQL = strSQL & " AND IB.IDProducto LIKE '" & SqlTexto(IDProducto) & "%'"
        End If
        If IDEstadoCalidad <> Nothing Then
            strSQL = strSQL & " AND IB.IDEstadoCalidad = '" & SqlTexto(IDEstadoCalidad) & "'"
        End If
        If IDTipoProducto <> 0 Then
            strSQL = strSQL & " AND P.IDTipoProducto = " & IDTipoProducto.ToString
        End If
        If IDDivisionProducto <> 0 Then
            strSQL = strSQL & " AND P.IDDivisionProducto = " & IDDivisionProducto.ToString
        End If
        If IDGrupoProducto <> 0 Then
            strSQL = strSQL & " AND P.IDGrupoProducto = " & IDGrupoProducto.ToString
        End If
        If IDFamiliaProducto <> 0 Then
            strSQL = strSQL & " AND P.IDFamiliaProducto = " & IDFamiliaProducto.ToString
        End If
        If IDLineaVenta <> 0 Then
            strSQL = strSQL & " AND P.IDLineaVenta = " & IDLineaVenta.ToString
        End If
        ' Every non-aggregated column of the SELECT, including both names, must appear here for
        ' the grouped query to be accepted.
        strSQL = strSQL & " GROUP BY IB.IDBodega, B.Nombre,IB.IDCompania, IB.IDProducto, P.Nombre, IB.IDEstadoCalidad, EC.Nombre"
        ' The default order lists table columns. A caller-supplied CampoOrdena must name a grouped
        ' column or one of the output aliases.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL = strSQL & " ORDER BY IB.IDBodega, B.Nombre, IB.IDCompania, IB.IDProducto, IB.IDEstadoCalidad"
        Else
            strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return (strSQL)
    End Function

    ''' <summary>
    ''' Produces the same totals as _ProductoEdoCalidadConUbicAnden. When the flag test allows it, a
    ''' UNION ALL block comes first and lists company products with no InventarioBodega row. Each of
    ''' those rows shows quality state '-', the label 'Nunca Ingresado' and zero quantities.
    ''' </summary>
    Private Function _ProductoMasProductoEdoCalidadConUbicAnden() As String
        'Consulta Para Reporte De Inventario Disponible Sin Lote Interno
        CadenaOuter()
        ' strSQL starts as Nothing. Concatenating onto it with & yields just the new fragment, so
        ' the first line needs no special case.
        Dim strSQL As String
        ' And binds tighter than Or, so the zero-row block is added when no flag is set or when
        ' any Sin flag is set. With only ConInventario the test is False and only the totals
        ' follow. With ConInventario and SinAsignado it is True.
        If ConInventario = False And SinInventario = False And ConAsignado = False And SinAsignado = False And ConDisponible = False And SinDisponible = False Or SinInventario = True Or SinAsignado = True Or SinDisponible = True Then
            strSQL = strSQL & " SELECT B.IDBodega, B.Nombre as NombreB, P.IDCompania, P.IDProducto, P.Nombre as NombreP,"
            strSQL = strSQL & " '-' IDEstadoCalidad, 'Nunca Ingresado' as NombreEC,"
            strSQL = strSQL & " 0 AS Inventario, 0 AS Asignado, 0 AS Disponible "
            ' Bodega joins BodegaCompania and then every Producto of the company, giving one
            ' candidate row per linked bodega and product.
            strSQL = strSQL & " FROM Bodega AS B INNER JOIN"
            strSQL = strSQL & " BodegaCompania AS BC ON B.IDBodega = BC.IDBodega INNER JOIN"
            strSQL = strSQL & " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
            strSQL = strSQL & " Producto AS P ON C.IDCompania = P.IDCompania INNER JOIN"
            strSQL = strSQL & " TipoProducto AS TP ON P.IDTipoProducto = TP.IDTipoProducto LEFT OUTER JOIN"
            strSQL = strSQL & " DivisionProducto AS DP ON P.IDDivisionProducto = DP.IDDivisionProducto LEFT OUTER JOIN"
            strSQL = strSQL & " GrupoProducto AS GP ON P.IDGrupoProducto = GP.IDGrupoProducto LEFT OUTER JOIN"
            strSQL = strSQL & " FamiliaProducto AS FP ON P.IDFamiliaProducto = FP.IDFamiliaProducto INNER JOIN"
            strSQL = strSQL & " LineaVenta AS LV ON P.IDLineaVenta = LV.IDLineaVenta AND P.IDLineaVenta = LV.IDLineaVenta"
            ' STR pads the company number to a fixed width on both sides, so each concatenation
            ' compares company and product as one pair. Company 5 with product A1 produces the
            ' same text in the outer query and in the subquery.
            strSQL = strSQL & " WHERE (STR(P.IDCompania) + P.IDProducto) NOT IN"
            strSQL = strSQL & " (SELECT (STR(IDCompania) + IDProducto) FROM InventarioBodega"
            strSQL = strSQL & " WHERE IDCompania = " & IDCompania.ToString

            ' With a bodega set, the subquery looks only in that bodega. A product stocked
            ' elsewhere but not here is therefore listed as never received for this bodega.
            If IDBodega <> 0 Then
                strSQL = strSQL & " AND IDBodega = " & IDBodega.ToString
            End If
            strSQL = strSQL & " )"
            ' These conditions apply to the outer query, after the subquery has been closed.
            strSQL = strSQL & " AND BC.IDCompania = " & IDCompania.ToString
            strSQL = strSQL & " AND BC.IDBodega IN (SELECT IDBodega FROM UsuarioBodegaCompania"
            strSQL = strSQL & " WHERE IDCompania = " & IDCompania.ToString
            strSQL = strSQL & " AND IDUsuario = '" & SqlTexto(IDUsuario) & "')"
            If IDBodega <> 0 Then
                strSQL = strSQL & " AND BC.IDBodega = " & IDBodega.ToString
            End If
            ' No IDEstadoCalidad filter is applied in this block, since these rows carry no
            ' quality state of their own.
            If IDProducto <> Nothing Then
                strSQL = strSQL & " AND P.IDProducto LIKE '" & SqlTexto(IDProducto) & "%'"
            End If
            If IDTipoProducto <> 0 Then
                strSQL = strSQL & " AND P.IDTipoProducto = " & IDTipoProducto.ToString
            End If
            If IDDivisionProducto <> 0 Then
                strSQL = strSQL & " AND P.IDDivisionProducto = " & IDDivisionProducto.ToString
            End If
            If IDGrupoProducto <> 0 Then
                strSQL = strSQL & " AND P.IDGrupoProducto = " & IDGrupoProducto.ToString
            End If
            If IDFamiliaProducto <> 0 Then
                strSQL = strSQL & " AND P.IDFamiliaProducto = " & IDFamiliaProducto.ToString
            End If
            If IDLineaVenta <> 0 Then
                strSQL = strSQL & " AND P.IDLineaVenta = " & IDLineaVenta.ToString
            End If
            ' Grouping by bodega and product collapses the joins into one zero row per pair.
            strSQL = strSQL & " GROUP BY B.IDBodega, B.Nombre, P.IDCompania, P.IDProducto, P.Nombre"
            ' Both blocks must keep the same ten columns in the same order with compatible types
            ' for UNION ALL.
            strSQL = strSQL & " UNION ALL"
        End If

        ' The second block matches the body of _ProductoEdoCalidadConUbicAnden, with every
        ' quantity column written with the IB prefix.
        strSQL = strSQL & " SELECT  IB.IDBodega, B.Nombre AS NombreB, IB.IDCompania, IB.IDProducto, P.Nombre AS NombreP, IB.IDEstadoCalidad, EC.Nombre AS NombreEC, SUM(IB.Inventario) "
        strSQL = strSQL & " AS Inventario, SUM(IB.Asignado) AS Asignado, SUM(IB.Inventario) - SUM(IB.Asignado) AS Disponible"
        strSQL = strSQL & " FROM InventarioBodega AS IB INNER JOIN"
        strSQL = strSQL & " Bodega AS B ON IB.IDBodega = B.IDBodega INNER JOIN"
        strSQL = strSQL & " Producto AS P ON IB.IDCompania = P.IDCompania AND IB.IDProducto = P.IDProducto INNER JOIN"
        strSQL = strSQL & " EstadoCalidad AS EC ON IB.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN"
        strSQL = strSQL & " TipoProducto AS TP ON P.IDTipoProducto = TP.IDTipoProducto LEFT OUTER JOIN"
        strSQL = strSQL & " DivisionProducto AS DP ON P.IDDivisionProducto = DP.IDDivisionProducto LEFT OUTER JOIN"
        strSQL = strSQL & " GrupoProducto AS GP ON P.IDGrupoProducto = GP.IDGrupoProducto LEFT OUTER JOIN"
        strSQL = strSQL & " FamiliaProducto AS FP ON P.IDFamiliaProducto = FP.IDFamiliaProducto INNER JOIN"
        strSQL = strSQL & " LineaVenta AS LV ON P.IDLineaVenta = LV.IDLineaVenta"
        strSQL = strSQL & " WHERE IB.IDCompania = " & IDCompania.ToString
        If ConInventario = True Then
            strSQL = strSQL & " AND Inventario > 0"
        End If
        If SinInventario = True Then
            strSQL = strSQL & " AND Inventario = 0"
        End If
        If ConAsignado = True Then
            strSQL = strSQL & " AND Asignado > 0"
        End If
        If SinAsignado = True Then
            strSQL = strSQL & " AND Asignado = 0"
        End If
        If ConDisponible = True Then
            strSQL = strSQL & " AND Inventario - Asignado > 0"
        End If
        If SinDisponible = True Then
            strSQL = strSQL & " AND Inventario - Asignado = 0"
        End If
        strSQL = strSQL & " AND IB.IDBodega IN (SELECT IDBodega FROM UsuarioBodegaCompania"
        strSQL = strSQL & " WHERE IDCompania = " & IDCompania.ToString
        strSQL = strSQL & " AND IDUsuario = '" & SqlTexto(IDUsuario) & "')"
        If IDBodega <> 0 Then
            strSQL = strSQL & " AND IB.IDBodega = " & IDBodega.ToString
        End If
        If IDProducto <> Nothing Then
            strSQL = strSQL & " AND IB.IDProducto LIKE '" & SqlTexto(IDProducto) & "%'"
        End If
        If IDEstadoCalidad <> Nothing Then
            strSQL = strSQL & " AND IB.IDEstadoCalidad = '" & SqlTexto(IDEstadoCalidad) & "'"
        End If
        If IDTipoProducto <> 0 Then
            strSQL = strSQL & " AND P.IDTipoProducto = " & IDTipoProducto.ToString
        End If
        If IDDivisionProducto <> 0 Then
            strSQL = strSQL & " AND P.IDDivisionProducto = " & IDDivisionProducto.ToString
        End If
        If IDGrupoProducto <> 0 Then
            strSQL = strSQL & " AND P.IDGrupoProducto = " & IDGrupoProducto.ToString
        End If
        If IDFamiliaProducto <> 0 Then
            strSQL = strSQL & " AND P.IDFamiliaProducto = " & IDFamiliaProducto.ToString
        End If
        If IDLineaVenta <> 0 Then
            strSQL = strSQL & " AND P.IDLineaVenta = " & IDLineaVenta.ToString
        End If
        strSQL = strSQL & " GROUP BY IB.IDBodega, B.Nombre, IB.IDCompania, IB.IDProducto, P.Nombre, IB.IDEstadoCalidad, EC.Nombre"
        ' With a UNION, ORDER BY applies to the combined result, so the default order uses output
        ' names such as NombreB instead of table prefixes.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL = strSQL & " ORDER BY IDBodega, NombreB, IDCompania, IDProducto, IDEstadoCalidad"
        Else
            strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return (strSQL)
    End Function

    ''' <summary>
    ''' Reads vInventarioBodegaCSUbicacion and reports, per bodega, company, product and quality
    ''' state, each ConUbicacion sum minus the matching SinUbicacion sum for inventory, assigned and
    ''' available. InventarioConUbicacion 20 with InventarioSinUbicacion 5 gives Inventario 15.
    ''' </summary>
    Private Function _ProductoEdoCalidadSinUbicAnden() As String
        'Consulta Para Reporte De Inventario Disponible Por Lote Interno Sin Ubic Anden
        CadenaOuter()
        Dim strSQL As String

        strSQL = "SELECT  v.IDBodega, B.Nombre AS NombreB, v.IDCompania, v.IDProducto, v.NombreP, v.IDEstadoCalidad, v.NombreEC, SUM(v.InventarioConUbicacion) "
        strSQL = strSQL & " - SUM(v.InventarioSinUbicacion) AS Inventario, SUM(v.AsignadoConUbicacion) - SUM(v.AsignadoSinUbicacion) AS Asignado, SUM(v.DisponibleConUbicacion) "
        strSQL = strSQL & " - SUM(v.DisponibleSinUbicacion) AS Disponible"
        ' Classification joins work as in the other inventory reports. Product and quality names
        ' come from the view itself, and EstadoCalidad is not joined here.
        strSQL = strSQL & " FROM vInventarioBodegaCSUbicacion AS v INNER JOIN"
        strSQL = strSQL & " Bodega AS B ON v.IDBodega = B.IDBodega INNER JOIN"
        strSQL = strSQL & " Producto AS P ON v.IDCompania = P.IDCompania AND v.IDProducto = P.IDProducto INNER JOIN"
        strSQL = strSQL & " TipoProducto AS TP ON P.IDTipoProducto = TP.IDTipoProducto LEFT OUTER JOIN"
        strSQL = strSQL & " DivisionProducto AS DP ON P.IDDivisionProducto = DP.IDDivisionProducto LEFT OUTER JOIN"
        strSQL = strSQL & " GrupoProducto AS GP ON P.IDGrupoProducto = GP.IDGrupoProducto LEFT OUTER JOIN"
        strSQL = strSQL & " FamiliaProducto AS FP ON P.IDFamiliaProducto = FP.IDFamiliaProducto INNER JOIN"
        strSQL = strSQL & " LineaVenta AS LV ON P.IDLineaVenta = LV.IDLineaVenta"
        strSQL = strSQL & " WHERE v.IDCompania = " & IDCompania.ToString
        ' Each flag tests the per-row difference of two view columns before grouping.
        ' ConInventario keeps a row with 20 and 5 but not one with 5 and 5.
        If ConInventario = True Then
            strSQL = strSQL & " AND InventarioConUbicacion - InventarioSinUbicacion > 0"
        End If
        If SinInventario = True Then
            strSQL = strSQL & " AND InventarioConUbicacion - InventarioSinUbicacion = 0"
        End If
        If ConAsignado = True Then
            strSQL = strSQL & " AND AsignadoConUbicacion - AsignadoSinUbicacion > 0"
        End If
        If SinAsignado = True Then
            strSQL = strSQL & " AND AsignadoConUbicacion - AsignadoSinUbicacion = 0"
        End If
        If ConDisponible = True Then
            strSQL = strSQL & " AND DisponibleConUbicacion - DisponibleSinUbicacion > 0"
        End If
        If SinDisponible = True Then
            strSQL = strSQL & " AND DisponibleConUbicacion - DisponibleSinUbicacion = 0"
        End If
        ' Limits the result to bodegas the user holds for the company, as the other inventory
        ' reports do.
        strSQL = strSQL & " AND v.IDBodega IN (SELECT IDBodega FROM UsuarioBodegaCompania "
        strSQL = strSQL & " WHERE IDCompania = " & IDCompania.ToString
        strSQL = strSQL & " AND IDUsuario = '" & SqlTexto(IDUsuario) & "')"
        If IDBodega <> 0 Then
            strSQL = strSQL & " AND v.IDBodega = " & IDBodega.ToString
        End If
        If IDProducto <> Nothing Then
            strSQL = strSQL & " AND v.IDProducto LIKE '" & SqlTexto(IDProducto) & "%'"
        End If
        If IDEstadoCalidad <> Nothing Then
            strSQL = strSQL & " AND IDEstadoCalidad = '" & SqlTexto(IDEstadoCalidad) & "'"
        End If
        If IDTipoProducto <> 0 Then
            strSQL = strSQL & " AND P.IDTipoProducto = " & IDTipoProducto.ToString
        End If
        If IDDivisionProducto <> 0 Then
            strSQL = strSQL & " AND P.IDDivisionProducto = " & IDDivisionProducto.ToString
        End If
        If IDGrupoProducto <> 0 Then
            strSQL = strSQL & " AND P.IDGrupoProducto = " & IDGrupoProducto.ToString
        End If
        If IDFamiliaProducto <> 0 Then
            strSQL = strSQL & " AND P.IDFamiliaProducto = " & IDFamiliaProducto.ToString
        End If
        If IDLineaVenta <> 0 Then
            strSQL = strSQL & " AND P.IDLineaVenta = " & IDLineaVenta.ToString
        End If
        ' The only place lstProductosSel is read. Its text follows NOT IN unchanged and removes
        ' the listed products from the totals.
        If lstProductosSel <> Nothing Then
            strSQL = strSQL & " AND v.IDProducto NOT IN " & lstProductosSel
        End If
        ' NombreP, IDEstadoCalidad and NombreEC are the view's columns, grouped so they can be
        ' selected without aggregation.
        strSQL = strSQL & " GROUP BY v.IDBodega,B.Nombre,v.IDCompania,v.IDProducto,NombreP,IDEstadoCalidad,NombreEC"
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL = strSQL & " ORDER BY v.IDBodega, B.Nombre, v.IDCompania, v.IDProducto, IDEstadoCalidad"
        Else
            strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return (strSQL)
    End Function
    ''' <summary>
    ''' Adds, ahead of the view-based totals of _ProductoEdoCalidadSinUbicAnden, the same 'Nunca
    ''' Ingresado' block used by _ProductoMasProductoEdoCalidadConUbicAnden. It decides which
    ''' products were never received by looking in vInventarioBodegaCSUbicacion instead of
    ''' InventarioBodega.
    ''' </summary>
    Private Function _ProductoMasProductoEdoCalidadSinUbicAnden() As String
        'Consulta Para Reporte De Inventario Disponible Sin Producto Mas Producto Sin Ubic Anden
        CadenaOuter()
        Dim strSQL As String

        ' Same flag test as the InventarioBodega version: the zero rows appear when no flag is set
        ' or when any Sin flag is set.
        If ConInventario = False And SinInventario = False And ConAsignado = False And SinAsignado = False And ConDisponible = False And SinDisponible = False Or SinInventario = True Or SinAsignado = True Or SinDisponible = True Then
            strSQL = strSQL & " SELECT B.IDBodega, B.Nombre AS NombreB, P.IDCompania, P.IDProducto, P.Nombre AS NombreP, '-' AS IDEstadoCalidad, 'Nunca Ingresado' AS NombreEC, 0 AS Inventario, "
            strSQL = strSQL & " 0 AS Asignado, 0 AS Disponible "
            strSQL = strSQL & " FROM Bodega AS B INNER JOIN"
            strSQL = strSQL & " BodegaCompania AS BC ON B.IDBodega = BC.IDBodega INNER JOIN"
            strSQL = strSQL & " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
            strSQL = strSQL & " Producto AS P ON C.IDCompania = P.IDCompania INNER JOIN"
            strSQL = strSQL & " TipoProducto AS TP ON P.IDTipoProducto = TP.IDTipoProducto LEFT OUTER JOIN"
            strSQL = strSQL & " DivisionProducto AS DP ON P.IDDivisionProducto = DP.IDDivisionProducto LEFT OUTER JOIN"
            strSQL = strSQL & " GrupoProducto AS GP ON P.IDGrupoProducto = GP.IDGrupoProducto LEFT OUTER JOIN"
            strSQL = strSQL & " FamiliaProducto AS FP ON P.IDFamiliaProducto = FP.IDFamiliaProducto INNER JOIN"
            strSQL = strSQL & " LineaVenta AS LV ON P.IDLineaVenta = LV.IDLineaVenta"
            strSQL = strSQL & " WHERE (STR(P.IDCompania) + P.IDProducto) NOT IN"
            ' The view supplies the company and product pairs already present. Pairs absent from
            ' the view come out as zero rows.
            strSQL = strSQL & " (SELECT (STR(IDCompania) + IDProducto) FROM vInventarioBodegaCSUbicacion"
            strSQL = strSQL & " WHERE IDCompania = " & IDCompania.ToString
            If IDBodega <> 0 Then
                strSQL = strSQL & " AND IDBodega = " & IDBodega.ToString
            End If
            strSQL = strSQL & " )"
            strSQL = strSQL & " AND BC.IDCompania = " & IDCompania.ToString
            strSQL = strSQL & " AND BC.IDBodega IN (SELECT IDBodega FROM UsuarioBodegaCompania"
            strSQL = strSQL & " WHERE IDCompania = " & IDCompania.ToString
            strSQL = strSQL & " AND IDUsuario = '" & SqlTexto(IDUsuario) & "')"
            If IDBodega <> 0 Then
                strSQL = strSQL & " AND BC.IDBodega = " & IDBodega.ToString
            End If
            If IDProducto <> Nothing Then
                strSQL = strSQL & " AND P.IDProducto LIKE '" & SqlTexto(IDProducto) & "%'"
            End If
            If IDTipoProducto <> 0 Then
                strSQL = strSQL & " AND P.IDTipoProducto = " & IDTipoProducto.ToString
            End If
            If IDDivisionProducto <> 0 Then
                strSQL = strSQL & " AND P.IDDivisionProducto = " & IDDivisionProducto.ToString
            End If
            If IDGrupoProducto <> 0 Then
                strSQL = strSQL & " AND P.IDGrupoProducto = " & IDGrupoProducto.ToString
            End If
            If IDFamiliaProducto <> 0 Then
                strSQL = strSQL & " AND P.IDFamiliaProducto = " & IDFamiliaProducto.ToString
            End If
            If IDLineaVenta <> 0 Then
                strSQL = strSQL & " AND P.IDLineaVenta = " & IDLineaVenta.ToString
            End If
            strSQL = strSQL & " GROUP BY B.IDBodega, B.Nombre,P.IDCompania, P.IDProducto, P.Nombre"
            strSQL = strSQL & " UNION ALL"
        End If
        ' The second block repeats _ProductoEdoCalidadSinUbicAnden, without the lstProductosSel
        ' exclusion.
        strSQL = strSQL & " SELECT v.IDBodega, B.Nombre AS NombreB, v.IDCompania, v.IDProducto, v.NombreP, v.IDEstadoCalidad, v.NombreEC, SUM(v.InventarioConUbicacion) "
        strSQL = strSQL & " - SUM(v.InventarioSinUbicacion) AS Inventario, SUM(v.AsignadoConUbicacion) - SUM(v.AsignadoSinUbicacion) AS Asignado, SUM(v.DisponibleConUbicacion) "
        strSQL = strSQL & " - SUM(v.DisponibleSinUbicacion) AS Disponible"
        strSQL = strSQL & " FROM vInventarioBodegaCSUbicacion AS v INNER JOIN"
        strSQL = strSQL & " Bodega AS B ON v.IDBodega = B.IDBodega INNER JOIN"
        strSQL = strSQL & " Producto AS P ON v.IDCompania = P.IDCompania AND v.IDProducto = P.IDProducto INNER JOIN"
        strSQL = strSQL & " TipoProducto AS TP ON P.IDTipoProducto = TP.IDTipoProducto LEFT OUTER JOIN"
        strSQL = strSQL & " DivisionProducto AS DP ON P.IDDivisionProducto = DP.IDDivisionProducto LEFT OUTER JOIN"
        strSQL = strSQL & " GrupoProducto AS GP ON P.IDGrupoProducto = GP.IDGrupoProducto LEFT OUTER JOIN"
        strSQL = strSQL & " FamiliaProducto AS FP ON P.IDFamiliaProducto = FP.IDFamiliaProducto INNER JOIN"
        strSQL = strSQL & " LineaVenta AS LV ON P.IDLineaVenta = LV.IDLineaVenta"
        strSQL = strSQL & " WHERE v.IDCompania = " & IDCompania.ToString
        If ConInventario = True Then
            strSQL = strSQL & " AND InventarioConUbicacion - InventarioSinUbicacion > 0"
        End If
        If SinInventario = True Then
            strSQL = strSQL & " AND InventarioConUbicacion - InventarioSinUbicacion = 0"
        End If
        If ConAsignado = True Then
            strSQL = strSQL & " AND AsignadoConUbicacion - AsignadoSinUbicacion > 0"
        End If
        If SinAsignado = True Then
            strSQL = strSQL & " AND AsignadoConUbicacion - AsignadoSinUbicacion = 0"
        End If
        If ConDisponible = True Then
            strSQL = strSQL & " AND DisponibleConUbicacion - DisponibleSinUbicacion > 0"
        End If
        If SinDisponible = True Then
            strSQL = strSQL & " AND DisponibleConUbicacion - DisponibleSinUbicacion = 0"
        End If
        strSQL = strSQL & " AND v.IDBodega IN (SELECT IDBodega FROM UsuarioBodegaCompania"
        strSQL = strSQL & " WHERE IDCompania = " & IDCompania.ToString
        strSQL = strSQL & " AND IDUsuario = '" & SqlTexto(IDUsuario) & "')"
        If IDBodega <> 0 Then
            strSQL = strSQL & " AND v.IDBodega = " & IDBodega.ToString
        End If
        If IDProducto <> Nothing Then
            strSQL = strSQL & " AND v.IDProducto LIKE '" & SqlTexto(IDProducto) & "%'"
        End If
        If IDEstadoCalidad <> Nothing Then
            strSQL = strSQL & " AND IDEstadoCalidad = '" & SqlTexto(IDEstadoCalidad) & "'"
        End If
        If IDTipoProducto <> 0 Then
            strSQL = strSQL & " AND P.IDTipoProducto = " & IDTipoProducto.ToString
        End If
        If IDDivisionProducto <> 0 Then
            strSQL = strSQL & " AND P.IDDivisionProducto = " & IDDivisionProducto.ToString
        End If
        If IDGrupoProducto <> 0 Then
            strSQL = strSQL & " AND P.IDGrupoProducto = " & IDGrupoProducto.ToString
        End If
        If IDFamiliaProducto <> 0 Then
            strSQL = strSQL & " AND P.IDFamiliaProducto = " & IDFamiliaProducto.ToString
        End If
        If IDLineaVenta <> 0 Then
            strSQL = strSQL & " AND P.IDLineaVenta = " & IDLineaVenta.ToString
        End If
        ' Grouping keeps the view's name columns. The order below uses output names because of the
        ' UNION.
        strSQL = strSQL & " GROUP BY v.IDBodega, B.Nombre, v.IDCompania, v.IDProducto, NombreP, IDEstadoCalidad, NombreEC"
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL = strSQL & " ORDER BY IDBodega, NombreB, IDCompania, IDProducto, IDEstadoCalidad"
        Else
            strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return (strSQL)
    End Function

    ''' <summary>
    ''' Totals Conjunto.Cantidad for conjuntos linked in ConjuntoTarea with IDTipoTarea 8 and
    ''' IDEstadoTarea 9, per bodega, company, product and quality state. The same sum is returned as
    ''' Inventario and as Asignado, so Disponible comes out as zero on each row.
    ''' </summary>
    Private Function _ProductoEdoCalidadEnUbicAnden() As String
        'Consulta Para Reporte De Inventario Disponible Por Lote Interno En Ubic Anden
        Dim strSQL As String

        strSQL = "SELECT C.IDBodega, B.Nombre AS NombreB, C.IDCompania, C.IDProducto, P.Nombre AS NombreP, C.IDEstadoCalidad, EC.Nombre AS NombreEC, SUM(C.Cantidad) "
        strSQL = strSQL & " AS Inventario, SUM(C.Cantidad) AS Asignado, SUM(C.Cantidad) - SUM(C.Cantidad) AS Disponible"
        strSQL = strSQL & " FROM Conjunto AS C INNER JOIN"
        strSQL = strSQL & " Bodega AS B ON C.IDBodega = B.IDBodega INNER JOIN"
        strSQL = strSQL & " Producto AS P ON C.IDCompania = P.IDCompania AND C.IDProducto = P.IDProducto INNER JOIN"
        strSQL = strSQL & " TipoProducto AS TP ON P.IDTipoProducto = TP.IDTipoProducto LEFT OUTER JOIN"
        strSQL = strSQL & " DivisionProducto AS DP ON P.IDDivisionProducto = DP.IDDivisionProducto LEFT OUTER JOIN"
        strSQL = strSQL & " GrupoProducto AS GP ON P.IDGrupoProducto = GP.IDGrupoProducto LEFT OUTER JOIN"
        strSQL = strSQL & " FamiliaProducto AS FP ON P.IDFamiliaProducto = FP.IDFamiliaProducto INNER JOIN"
        strSQL = strSQL & " LineaVenta AS LV ON P.IDLineaVenta = LV.IDLineaVenta INNER JOIN"
        strSQL = strSQL & " EstadoCalidad AS EC ON C.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN"
        strSQL = strSQL & " ConjuntoTarea AS CT ON C.IDConjunto = CT.IDConjunto"
        ' Both task conditions are fixed in the text. Only the company and the optional filters
        ' below vary.
        strSQL = strSQL & " WHERE CT.IDTipoTarea = 8"
        strSQL = strSQL & " AND CT.IDEstadoTarea = 9"
        strSQL = strSQL & " AND C.IDCompania = " & IDCompania.ToString
        ' The inventory and assigned flags both test Cantidad on each Conjunto row, so
        ' ConInventario and ConAsignado add the same condition.
        If ConInventario = True Then
            strSQL = strSQL & " AND Cantidad > 0"
        End If
        If SinInventario = True Then
            strSQL = strSQL & " AND Cantidad = 0"
        End If
        If ConAsignado = True Then
            strSQL = strSQL & " AND Cantidad > 0"
        End If
        If SinAsignado = True Then
            strSQL = strSQL & " AND Cantidad = 0"
        End If
        If ConDisponible = True Then
            strSQL = strSQL & " AND Cantidad - Cantidad > 0"
        End If
        If SinDisponible = True Then
            strSQL = strSQL & " AND Cantidad - Cantidad = 0"
        End If
        ' Limits the result to bodegas the user holds for the company, matching the other
        ' inventory reports.
        strSQL = strSQL & " AND C.IDBodega IN  (SELECT IDBodega FROM UsuarioBodegaCompania"
        strSQL = strSQL & " WHERE IDCompania = " & IDCompania.ToString
        strSQL = strSQL & " AND IDUsuario = '" & SqlTexto(IDUsuario) & "')"

        If IDBodega <> 0 Then
            strSQL = strSQL & " AND C.IDBodega = " & IDBodega.ToString
        End If
        If IDProducto <> Nothing Then
            strSQL = strSQL & " AND C.IDProducto LIKE '" & SqlTexto(IDProducto) & "%'"
        End If
        If IDEstadoCalidad <> Nothing Then
            strSQL = strSQL & " AND C.IDEstadoCalidad = '" & SqlTexto(IDEstadoCalidad) & "'"
        End If
        If IDTipoProducto <> 0 Then
            strSQL = strSQL & " AND P.IDTipoProducto = " & IDTipoProducto.ToString
        End If
        If IDDivisionProducto <> 0 Then
            strSQL = strSQL & " AND P.IDDivisionProducto = " & IDDivisionProducto.ToString
        End If
        If IDGrupoProducto <> 0 Then
            strSQL = strSQL & " AND P.IDGrupoProducto = " & IDGrupoProducto.ToString
        End If
        If IDFamiliaProducto <> 0 Then
            strSQL = strSQL & " AND P.IDFamiliaProducto = " & IDFamiliaProducto.ToString
        End If
        If IDLineaVenta <> 0 Then
            strSQL = strSQL & " AND P.IDLineaVenta = " & IDLineaVenta.ToString
        End If
        ' Groups by the Conjunto keys together with the bodega, product and quality names.
        strSQL = strSQL & " GROUP BY C.IDBodega, B.Nombre,C.IDCompania, C.IDProducto, P.Nombre, C.IDEstadoCalidad, EC.Nombre"
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL = strSQL & " ORDER BY C.IDBodega, B.Nombre, C.IDCompania, C.IDProducto, C.IDEstadoCalidad"
        Else
            strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return (strSQL)
    End Function

    ''' <summary>
    ''' Produces the same totals as _ProductoEdoCalidadEnUbicAnden. Under the usual flag test, they
    ''' are preceded by zero rows for company products that have no Conjunto row at all.
    ''' </summary>
    Private Function _ProductoMasProductoEdoCalidadEnUbicAnden() As String
        'Consulta Para Reporte De Inventario Disponible Sin Producto Mas Producto En Ubic Anden
        CadenaOuter()
        Dim strSQL As String
        ' The zero-row block is included when no flag is set or when any Sin flag is set.
        If ConInventario = False And SinInventario = False And ConAsignado = False And SinAsignado = False And ConDisponible = False And SinDisponible = False Or SinInventario = True Or SinAsignado = True Or SinDisponible = True Then
            strSQL = strSQL & " SELECT  B.IDBodega, B.Nombre AS NombreB, P.IDCompania, P.IDProducto, P.Nombre AS NombreP, '-' AS IDEstadoCalidad, 'Nunca Ingresado' AS NombreEC, 0 AS Inventario, "
            strSQL = strSQL & " 0 AS Asignado, 0 AS Disponible "
            strSQL = strSQL & " FROM Bodega AS B INNER JOIN"
            strSQL = strSQL & " BodegaCompania AS BC ON B.IDBodega = BC.IDBodega INNER JOIN"
            strSQL = strSQL & " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
            strSQL = strSQL & " Producto AS P ON C.IDCompania = P.IDCompania INNER JOIN"
            strSQL = strSQL & " TipoProducto AS TP ON P.IDTipoProducto = TP.IDTipoProducto LEFT OUTER JOIN"
            strSQL = strSQL & " DivisionProducto AS DP ON P.IDDivisionProducto = DP.IDDivisionProducto LEFT OUTER JOIN"
            strSQL = strSQL & " GrupoProducto AS GP ON P.IDGrupoProducto = GP.IDGrupoProducto LEFT OUTER JOIN"
            strSQL = strSQL & " FamiliaProducto AS FP ON P.IDFamiliaProducto = FP.IDFamiliaProducto INNER JOIN"
            strSQL = strSQL & " LineaVenta AS LV ON P.IDLineaVenta = LV.IDLineaVenta"
            ' This subquery reads every Conjunto row of the company, without the task conditions
            ' that the second block applies.
            strSQL = strSQL & " WHERE (STR(P.IDCompania) + P.IDProducto) NOT IN "
            strSQL = strSQL & " (SELECT (STR(IDCompania) + IDProducto) FROM Conjunto"
            strSQL = strSQL & " WHERE IDCompania = " & IDCompania.ToString
            If IDBodega <> 0 Then
                strSQL = strSQL & " AND IDBodega = " & IDBodega.ToString
            End If
            strSQL = strSQL & " )"
            strSQL = strSQL & " AND BC.IDCompania = " & IDCompania.ToString
            strSQL = strSQL & " AND BC.IDBodega IN (SELECT IDBodega FROM UsuarioBodegaCompania"
            strSQL = strSQL & " WHERE IDCompania = " & IDCompania.ToString
            strSQL = strSQL & " AND IDUsuario = '" & SqlTexto(IDUsuario) & "')"
            If IDBodega <> 0 Then
                strSQL = strSQL & " AND BC.IDBodega = " & IDBodega.ToString
            End If
            If IDProducto <> Nothing Then
                strSQL = strSQL & " AND P.IDProducto LIKE '" & SqlTexto(IDProducto) & "%'"
            End If
            If IDTipoProducto <> 0 Then
                strSQL = strSQL & " AND P.IDTipoProducto = " & IDTipoProducto.ToString
            End If
            If IDDivisionProducto <> 0 Then
                strSQL = strSQL & " AND P.IDDivisionProducto = " & IDDivisionProducto.ToString
            End If
            If IDGrupoProducto <> 0 Then
                strSQL = strSQL & " AND P.IDGrupoProducto = " & IDGrupoProducto.ToString
            End If
            If IDFamiliaProducto <> 0 Then
                strSQL = strSQL & " AND P.IDFamiliaProducto = " & IDFamiliaProducto.ToString
            End If
            If IDLineaVenta <> 0 Then
                strSQL = strSQL & " AND P.IDLineaVenta = " & IDLineaVenta.ToString
            End If
            strSQL = strSQL & " GROUP BY B.IDBodega, B.Nombre, P.IDCompania, P.IDProducto, P.Nombre"
            strSQL = strSQL & " UNION ALL"
        End If
        ' The second block matches the body of _ProductoEdoCalidadEnUbicAnden.
        strSQL = strSQL & " SELECT  C.IDBodega, B.Nombre AS NombreB, C.IDCompania, C.IDProducto, P.Nombre AS NombreP, C.IDEstadoCalidad, EC.Nombre AS NombreEC, SUM(C.Cantidad) "
        strSQL = strSQL & " AS Inventario, SUM(C.Cantidad) AS Asignado, SUM(C.Cantidad) - SUM(C.Cantidad) AS Disponible"
        strSQL = strSQL & " FROM Conjunto AS C INNER JOIN"
        strSQL = strSQL & " Bodega AS B ON C.IDBodega = B.IDBodega INNER JOIN"
        strSQL = strSQL & " Producto AS P ON C.IDCompania = P.IDCompania AND C.IDProducto = P.IDProducto INNER JOIN"
        strSQL = strSQL & " TipoProducto AS TP ON P.IDTipoProducto = TP.IDTipoProducto LEFT OUTER JOIN"
        strSQL = strSQL & " DivisionProducto AS DP ON P.IDDivisionProducto = DP.IDDivisionProducto LEFT OUTER JOIN"
        strSQL = strSQL & " GrupoProducto AS GP ON P.IDGrupoProducto = GP.IDGrupoProducto LEFT OUTER JOIN"
        strSQL = strSQL & " FamiliaProducto AS FP ON P.IDFamiliaProducto = FP.IDFamiliaProducto INNER JOIN"
        strSQL = strSQL & " LineaVenta AS LV ON P.IDLineaVenta = LV.IDLineaVenta INNER JOIN"
        strSQL = strSQL & " EstadoCalidad AS EC ON C.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN"
        strSQL = strSQL & " ConjuntoTarea AS CT ON C.IDConjunto = CT.IDConjunto"
        strSQL = strSQL & " WHERE CT.IDTipoTarea = 8"
        strSQL = strSQL & " AND CT.IDEstadoTarea = 9"
        strSQL = strSQL & " AND C.IDCompania = " & IDCompania.ToString
        If ConInventario = True Then
            strSQL = strSQL & " AND Cantidad > 0"
        End If
        If SinInventario = True Then
            strSQL = strSQL & " AND Cantidad = 0"
        End If
        If ConAsignado = True Then
            strSQL = strSQL & " AND Cantidad > 0"
        End If
        If SinAsignado = True Then
            strSQL = strSQL & " AND Cantidad = 0"
        End If
        If ConDisponible = True Then
            strSQL = strSQL & " AND Cantidad - Cantidad > 0"
        End If
        If SinDisponible = True Then
            strSQL = strSQL & " AND Cantidad - Cantidad = 0"
        End If
        strSQL = strSQL & " AND C.IDBodega IN (SELECT IDBodega FROM UsuarioBodegaCompania"
        strSQL = strSQL & " WHERE IDCompania = " & IDCompania.ToString
        strSQL = strSQL & " AND IDUsuario = '" & SqlTexto(IDUsuario) & "')"
        If IDBodega <> 0 Then
            strSQL = strSQL & " AND C.IDBodega = " & IDBodega.ToString
        End If
        If IDProducto <> Nothing Then
            strSQL = strSQL & " AND C.IDProducto LIKE '" & SqlTexto(IDProducto) & "%'"
        End If
        If IDEstadoCalidad <> Nothing Then
            strSQL = strSQL & " AND C.IDEstadoCalidad = '" & SqlTexto(IDEstadoCalidad) & "'"
        End If
        If IDTipoProducto <> 0 Then
            strSQL = strSQL & " AND P.IDTipoProducto = " & IDTipoProducto.ToString
        End If
        If IDDivisionProducto <> 0 Then
            strSQL = strSQL & " AND P.IDDivisionProducto = " & IDDivisionProducto.ToString
        End If
        If IDGrupoProducto <> 0 Then
            strSQL = strSQL & " AND P.IDGrupoProducto = " & IDGrupoProducto.ToString
        End If
        If IDFamiliaProducto <> 0 Then
            strSQL = strSQL & " AND P.IDFamiliaProducto = " & IDFamiliaProducto.ToString
        End If
        If IDLineaVenta <> 0 Then
            strSQL = strSQL & " AND P.IDLineaVenta = " & IDLineaVenta.ToString
        End If
        strSQL = strSQL & " GROUP BY C.IDBodega, B.Nombre, C.IDCompania, C.IDProducto, P.Nombre, C.IDEstadoCalidad, EC.Nombre"
        ' Output column names are used in the default order because of the UNION.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL = strSQL & " ORDER BY IDBodega, NombreB, IDCompania, IDProducto, IDEstadoCalidad"
        Else
            strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return (strSQL)
    End Function

    ''' <summary>
    ''' Returns the InventarioBodega rows of one bodega, product and quality state that hold
    ''' assigned quantity, with product, container and quality names. IDBodega, IDProducto and
    ''' IDEstadoCalidad are written unconditionally, and the company is not filtered.
    ''' </summary>
    Private Function _Asignados() As String
        Dim strSQL As String

        strSQL = "SELECT  IB.IDBodega, IB.IDCompania, IB.IDProducto, P.Nombre AS NombreP, IB.IDTipoContenedor, TC.Nombre AS NombreTC, IB.IDEstadoCalidad, EC.Nombre AS NombreEC, "
        strSQL = strSQL & " IB.LoteInterno, IB.CajaXConjunto, IB.UnidadXCaja, IB.Asignado, IB.Inventario"
        strSQL = strSQL & " FROM InventarioBodega AS IB INNER JOIN"
        strSQL = strSQL & " Producto AS P ON IB.IDCompania = P.IDCompania AND IB.IDProducto = P.IDProducto INNER JOIN"
        strSQL = strSQL & " TipoContenedor AS TC ON IB.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN"
        strSQL = strSQL & " EstadoCalidad AS EC ON IB.IDEstadoCalidad = EC.IDEstadoCalidad"
        strSQL = strSQL & " WHERE IB.IDBodega = " & IDBodega.ToString
        strSQL = strSQL & " AND IB.IDProducto = '" & SqlTexto(IDProducto) & "'"
        strSQL = strSQL & " AND IB.IDEstadoCalidad = '" & SqlTexto(IDEstadoCalidad) & "'"
        ' Container type narrows the rows only when it is nonzero.
        If IDTipoContenedor <> 0 Then
            strSQL = strSQL & " AND IB.IDTipoContenedor = " & IDTipoContenedor.ToString
        End If
        ' LoteInterno narrows by exact match only when it is set.
        If LoteInterno <> Nothing Then
            strSQL = strSQL & " AND IB.LoteInterno = '" & SqlTexto(LoteInterno) & "'"
        End If
        ' The pack sizes filter only when both are nonzero. UnidadXCaja 12 with CajaXConjunto 0
        ' adds neither test. VB's And evaluates both sides, which is harmless here.
        If UnidadXCaja <> 0 And CajaXConjunto <> 0 Then
            strSQL = strSQL & " AND IB.UnidadXCaja = " & UnidadXCaja.ToString
            strSQL = strSQL & " AND IB.CajaXConjunto = " & CajaXConjunto.ToString
        End If
        ' Keeps only rows that have something assigned.
        strSQL = strSQL & " AND IB.Asignado > 0 "
        ' Within each product, container and quality state, lots come out in ascending order.
        strSQL = strSQL & " ORDER BY IB.IDBodega, IB.IDCompania, IB.IDProducto, IB.IDTipoContenedor,"
        strSQL = strSQL & " IB.IDEstadoCalidad, IB.LoteInterno ASC, IB.CajaXConjunto, IB.UnidadXCaja"

        Return (strSQL)
    End Function

    ''' <summary>
    ''' Same lookup as _Asignados, but it keeps rows where Inventario exceeds Asignado. A row with
    ''' 10 stored and 3 assigned passes; one with 5 and 5 does not.
    ''' </summary>
    Private Function _InventarioDisponible() As String
        Dim strSQL As String

        strSQL = "SELECT IB.IDBodega, IB.IDCompania, IB.IDProducto, P.Nombre AS NombreP, IB.IDTipoContenedor, TC.Nombre AS NombreTC, IB.IDEstadoCalidad, EC.Nombre AS NombreEC, "
        strSQL = strSQL & " IB.LoteInterno, IB.CajaXConjunto, IB.UnidadXCaja, IB.Asignado, IB.Inventario"
        strSQL = strSQL & " FROM InventarioBodega AS IB INNER JOIN"
        strSQL = strSQL & " Producto AS P ON IB.IDCompania = P.IDCompania AND IB.IDProducto = P.IDProducto INNER JOIN"
        strSQL = strSQL & " TipoContenedor AS TC ON IB.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN"
        strSQL = strSQL & " EstadoCalidad AS EC ON IB.IDEstadoCalidad = EC.IDEstadoCalidad"
        strSQL = strSQL & " WHERE IB.IDBodega = " & IDBodega.ToString
        strSQL = strSQL & " AND IB.IDProducto = '" & SqlTexto(IDProducto) & "'"
        strSQL = strSQL & " AND IB.IDEstadoCalidad = '" & SqlTexto(IDEstadoCalidad) & "'"
        If IDTipoContenedor <> 0 Then
            strSQL = strSQL & " AND IB.IDTipoContenedor = " & IDTipoContenedor.ToString
        End If
        If LoteInterno <> Nothing Then
            strSQL = strSQL & " AND IB.LoteInterno = '" & SqlTexto(LoteInterno) & "'"
        End If
        ' Same pairing rule for pack sizes as in _Asignados.
        If UnidadXCaja <> 0 And CajaXConjunto <> 0 Then
            strSQL = strSQL & " AND IB.UnidadXCaja = " & UnidadXCaja.ToString
            strSQL = strSQL & " AND IB.CajaXConjunto = " & CajaXConjunto.ToString
        End If
        strSQL = strSQL & " AND IB.Inventario > IB.Asignado "
        strSQL = strSQL & " ORDER BY IB.IDBodega, IB.IDCompania, IB.IDProducto, IB.IDTipoContenedor,"
        strSQL = strSQL & " IB.IDEstadoCalidad, IB.LoteInterno ASC, IB.CajaXConjunto, IB.UnidadXCaja"

        Return (strSQL)
    End Function

    ''' <summary>
    ''' Compares two quantities that vDiferenciaInventario supplies for one bodega and company, per
    ''' product, quality state and container type. Only groups where the two totals differ are
    ''' returned.
    ''' </summary>
    Private Function _DiferenciaInventarioBodega() As String
        Dim strSQL As String

        strSQL = "SELECT IDBodega,IDCompania,IDProducto,NombreProducto,IDEstadoCalidad,NombreEstadoCalidad,IDTipoContenedor,"
        strSQL = strSQL & " SUM(CantidadInventario) CantidadInventario,"
        strSQL = strSQL & " SUM(CantidadConjunto) CantidadConjunto,"
        ' Example: CantidadInventario totalling 100 against CantidadConjunto totalling 96 yields
        ' Diferencia 4. A group with equal sums is removed by the HAVING clause.
        strSQL = strSQL & " SUM(CantidadInventario) - SUM(CantidadConjunto) Diferencia"
        strSQL = strSQL & " FROM vDiferenciaInventario"
        ' Bodega and company are both written unconditionally, so zero is matched literally.
        strSQL = strSQL & " WHERE IDBodega = " & IDBodega.ToString
        strSQL = strSQL & " AND IDCompania = " & IDCompania.ToString
        strSQL = strSQL & " GROUP BY IDBodega,IDCompania,IDProducto,NombreProducto,IDEstadoCalidad,NombreEstadoCalidad,IDTipoContenedor"
        strSQL = strSQL & " HAVING SUM(CantidadInventario) - SUM(CantidadConjunto) <> 0"
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL = strSQL & " ORDER BY IDBodega,IDCompania,IDEstadoCalidad,IDProducto"
        Else
            strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return (strSQL)
    End Function
    ''' <summary>
    ''' Same structure as _DiferenciaInventarioBodega, but over vDiferenciaAsignado. It compares
    ''' CantidadAsignado with CantidadDetalleSalida per product and quality state, without container
    ''' type.
    ''' </summary>
    Private Function _DiferenciaAsignadoEnInventarioBodega() As String
        Dim strSQL As String

        strSQL = "SELECT IDBodega,IDCompania,IDProducto,NombreProducto,IDEstadoCalidad,NombreEstadoCalidad,"
        strSQL = strSQL & " SUM(CantidadAsignado) CantidadAsignado,"
        strSQL = strSQL & " SUM(CantidadDetalleSalida) CantidadDetalleSalida,"
        strSQL = strSQL & " SUM(CantidadAsignado) - SUM(CantidadDetalleSalida) Diferencia"
        strSQL = strSQL & " FROM vDiferenciaAsignado"
        strSQL = strSQL & " WHERE IDBodega = " & IDBodega.ToString
        strSQL = strSQL & " AND IDCompania = " & IDCompania.ToString
        strSQL = strSQL & " GROUP BY IDBodega,IDCompania,IDProducto,NombreProducto,IDEstadoCalidad,NombreEstadoCalidad"
        ' Groups whose two totals agree are dropped. A negative Diferencia means
        ' CantidadDetalleSalida is the larger total.
        strSQL = strSQL & " HAVING SUM(CantidadAsignado) - SUM(CantidadDetalleSalida) <> 0"
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL = strSQL & " ORDER BY IDBodega,IDCompania,IDEstadoCalidad,IDProducto"
        Else
            strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return (strSQL)
    End Function

    ''' <summary>
    ''' Lists individual InventarioBodega rows rather than totals, with bodega, product, container
    ''' and quality names, and Disponible computed per row.
    ''' </summary>
    Private Function _InventarioBodegaDisponible() As String
        Dim strSQL As String

        strSQL = "SELECT IB.IDBodega, B.Nombre AS NombreB, IB.IDCompania, IB.IDProducto, P.Nombre AS NombreP, IB.IDTipoContenedor, TC.Nombre AS NombreTC, IB.IDEstadoCalidad, "
        ' A row with Inventario 12 and Asignado 5 shows Disponible 7.
        strSQL = strSQL & " EC.Nombre AS NombreEC, IB.LoteInterno, IB.CajaXConjunto, IB.UnidadXCaja, IB.Asignado, IB.Inventario, IB.Inventario - IB.Asignado AS Disponible"
        strSQL = strSQL & " FROM InventarioBodega AS IB INNER JOIN"
        strSQL = strSQL & " Bodega AS B ON IB.IDBodega = B.IDBodega INNER JOIN"
        strSQL = strSQL & " Producto AS P ON IB.IDCompania = P.IDCompania AND IB.IDProducto = P.IDProducto INNER JOIN"
        strSQL = strSQL & " TipoContenedor AS TC ON IB.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN"
        strSQL = strSQL & " EstadoCalidad AS EC ON IB.IDEstadoCalidad = EC.IDEstadoCalidad"
        strSQL = strSQL & " WHERE IB.IDCompania = " & IDCompania.ToString

        strSQL = strSQL & " AND IB.IDBodega IN (SELECT IDBodega"
        strSQL = strSQL & " FROM UsuarioBodegaCompania"

        strSQL = strSQL & " WHERE IDCompania = " & IDCompania.ToString
        strSQL = strSQL & " AND IDUsuario = '" & SqlTexto(IDUsuario) & "')"

        If IDBodega <> 0 Then
            strSQL = strSQL & " AND IB.IDBodega = " & IDBodega.ToString
        End If
        If IDProducto <> Nothing Then
            strSQL = strSQL & " AND IB.IDProducto LIKE '" & SqlTexto(IDProducto) & "%'"
        End If
        If IDTipoContenedor <> 0 Then
            strSQL = strSQL & " AND IB.IDTipoContenedor = " & IDTipoContenedor.ToString
        End If
        If IDEstadoCalidad <> Nothing Then
            strSQL = strSQL & " AND IB.IDEstadoCalidad = '" & SqlTexto(IDEstadoCalidad) & "'"
        End If
        ' LoteInterno is matched by prefix here, unlike the exact match used by the key-based
        ' queries.
        If LoteInterno <> Nothing Then
            strSQL = strSQL & " AND LoteInterno LIKE '" & SqlTexto(LoteInterno) & "%'"
        End If
        ' CajaXConjunto and UnidadXCaja filter independently of each other, each only when
        ' nonzero.
        If CajaXConjunto <> 0 Then
            strSQL = strSQL & " AND CajaXConjunto = " & CajaXConjunto.ToString
        End If
        If UnidadXCaja <> 0 Then
            strSQL = strSQL & " AND UnidadXCaja = " & UnidadXCaja.ToString
        End If
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL = strSQL & " ORDER BY IB.IDBodega, IB.IDCompania, IB.IDProducto, IB.IDTipoContenedor, IB.IDEstadoCalidad, LoteInterno, CajaXConjunto, UnidadXCaja"
        Else
            strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Return (strSQL)
    End Function

    ''' <summary>
    ''' Builds the requirement report from vRequerido or fRequerido. It joins an inventory source
    ''' chosen by iTipoReporte and outer-joins ConfiguracionProducto, then totals Cantidad and
    ''' CantidadPorRecibir per bodega and product.
    ''' </summary>
    Private Function _ReporteRequerido(ByVal iTipoReporte As Integer) As String
        Dim strSQL As String
        ' A fixed base date. It is passed as the third argument of the table function, and the
        ' WHERE clause below also accepts rows stamped with it whatever the requested range.
        Dim dFechaHoraBase As Date = CDate("01/01/2005")

        ' ISNULL turns configuration values missing from the outer join into 0 days.
        strSQL = "SELECT   vR.IDBodega, vR.NombreBodega, vR.IDCompania, vR.IDProducto, vR.NombreProducto, SUM(vR.Cantidad) AS Unidades, SUM(vR.CantidadPorRecibir) "
        strSQL = strSQL & " AS CantidadPorRecibir, vID.Inventario, vID.Disponible, ISNULL(CP.DiasInventarioSeguro, 0) AS DiasInventarioSeguro, ISNULL(CP.DiasEntregaProveedor, 0) "
        strSQL = strSQL & " AS DiasEntregaProveedor"

        ' Case 1 joins vInventarioDisponibleTotal, case 2 joins vInventarioDisponibleSinUbicacion
        ' and case 3 joins vInventarioDisponibleEnUbicacion. _CreaCadenaSeleccion passes only
        ' these three values; any other would leave the statement without a FROM clause.
        Select Case iTipoReporte
            Case 1 'Reporte Requerido Con Ubic Así Se Toma En Cuenta Producto Mas Producto En Ubic Anden
                ' The view is used only when both dates are unset. Setting just one date still
                ' calls fRequerido, with Date.MinValue as the other argument.
                If FechaHoraInicial = Date.MinValue And FechaHoraFinal = Date.MinValue Then
                    strSQL = strSQL & " FROM vRequerido AS vR INNER JOIN"
                    strSQL = strSQL & " vInventarioDisponibleTotal AS vID ON vR.IDBodega = vID.IDBodega AND vR.IDCompania = vID.IDCompania AND "
                    strSQL = strSQL & " vR.IDProducto = vID.IDProducto LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vR.IDBodega = CP.IDBodega AND vR.IDCompania = CP.IDCompania AND vR.IDProducto = CP.IDProducto"
                Else
                    ' The function receives the start, the end and the base date, formatted by
                    ' FormateaFechaHora and FormateaFecha.
                    strSQL = strSQL & " FROM fRequerido("
                    strSQL = strSQL & FormateaFechaHora(FechaHoraInicial) & "," & FormateaFechaHora(FechaHoraFinal) & ","
                    strSQL = strSQL & FormateaFecha(dFechaHoraBase) & ")  AS vR INNER JOIN"
                    strSQL = strSQL & " vInventarioDisponibleTotal AS vID ON vR.IDBodega = vID.IDBodega AND vR.IDCompania = vID.IDCompania AND "
                    strSQL = strSQL & " vR.IDProducto = vID.IDProducto LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vR.IDBodega = CP.IDBodega AND vR.IDCompania = CP.IDCompania AND vR.IDProducto = CP.IDProducto"
                End If

            Case 2 'Reporte Requerido Si Se Selecciono Reporte Sin Ubicación No Hay Producto Mas Producto
                If FechaHoraInicial = Date.MinValue And FechaHoraFinal = Date.MinValue Then
                    strSQL = strSQL & " FROM vRequerido AS vR INNER JOIN"
                    strSQL = strSQL & " vInventarioDisponibleSinUbicacion AS vID ON vR.IDBodega = vID.IDBodega AND vR.IDCompania = vID.IDCompania AND "
                    strSQL = strSQL & " vR.IDProducto = vID.IDProducto LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vR.IDBodega = CP.IDBodega AND vR.IDCompania = CP.IDCompania AND vR.IDProducto = CP.IDProducto"
                Else
                    strSQL = strSQL & " FROM fRequerido("
                    strSQL = strSQL & FormateaFechaHora(FechaHoraInicial) & "," & FormateaFechaHora(FechaHoraFinal) & ","
                    strSQL = strSQL & FormateaFecha(dFechaHoraBase) & ") AS vR INNER JOIN"
                    strSQL = strSQL & " vInventarioDisponibleSinUbicacion AS vID ON vR.IDBodega = vID.IDBodega AND vR.IDCompania = vID.IDCompania AND "
                    strSQL = strSQL & " vR.IDProducto = vID.IDProducto LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vR.IDBodega = CP.IDBodega AND vR.IDCompania = CP.IDCompania AND vR.IDProducto = CP.IDProducto"
                End If
            Case 3 'Reporte Requerido Si Se Selecciono Reporte Ubic Anden En Ubic Anden Los Productos Estan Sin Lote Interno, Y vRequerudo No Muestra Lote Interno, Es Por Ello Que No Se Hace (Producto Mas Producto)
                If FechaHoraInicial = Date.MinValue And FechaHoraFinal = Date.MinValue Then
                    strSQL = strSQL & " FROM vRequerido AS vR INNER JOIN "
                    strSQL = strSQL & " vInventarioDisponibleEnUbicacion AS vID ON vR.IDBodega = vID.IDBodega AND vR.IDCompania = vID.IDCompania AND "
                    strSQL = strSQL & " vR.IDProducto = vID.IDProducto LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vR.IDBodega = CP.IDBodega AND vR.IDCompania = CP.IDCompania AND vR.IDProducto = CP.IDProducto"
                Else
                    strSQL = strSQL & " FROM fRequerido("
                    strSQL = strSQL & FormateaFechaHora(FechaHoraInicial) & "," & FormateaFechaHora(FechaHoraFinal) & ","
                    strSQL = strSQL & FormateaFecha(dFechaHoraBase) & ") AS vR INNER JOIN "
                    strSQL = strSQL & " vInventarioDisponibleEnUbicacion AS vID ON vR.IDBodega = vID.IDBodega AND vR.IDCompania = vID.IDCompania AND "
                    strSQL = strSQL & " vR.IDProducto = vID.IDProducto LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vR.IDBodega = CP.IDBodega AND vR.IDCompania = CP.IDCompania AND vR.IDProducto = CP.IDProducto"
                End If
        End Select

        ' WHERE 1 = 1 lets every following condition start with AND, whether or not any optional
        ' filter is added.
        strSQL = strSQL & " WHERE 1 = 1"
        If IDBodega <> 0 Then
            strSQL = strSQL & " AND vR.IDBodega = " & IDBodega.ToString
        End If
        ' The company is written unconditionally.
        strSQL = strSQL & " AND vR.IDCompania = " & IDCompania.ToString
        ' The date window is applied on both the view path and the function path. Rows stamped
        ' with the base date pass through the OR regardless of the window.
        strSQL = strSQL & " AND ((vR.FechaHora >= " & FormateaFechaHora(FechaHoraInicial)
        strSQL = strSQL & " AND vR.FechaHora <= " & FormateaFechaHora(FechaHoraFinal) & ")"
        strSQL = strSQL & " OR (vR.FechaHora = " & FormateaFecha(dFechaHoraBase) & "))"
        ' Limits the rows to bodegas the user holds for the company.
        strSQL = strSQL & " AND vR.IDBodega in (SELECT IDBodega FROM UsuarioBodegaCompania "
        strSQL = strSQL & " WHERE IDCompania = " & IDCompania.ToString
        strSQL = strSQL & " AND IDUsuario = '" & SqlTexto(IDUsuario) & "')"
        If IDTipoProducto <> 0 Then
            strSQL = strSQL & " AND vR.IDTipoProducto = " & IDTipoProducto.ToString
        End If
        If IDDivisionProducto <> 0 Then
            strSQL = strSQL & " AND vR.IDDivisionProducto = " & IDDivisionProducto.ToString
        End If
        If IDGrupoProducto <> 0 Then
            strSQL = strSQL & " AND vR.IDGrupoProducto = " & IDGrupoProducto.ToString
        End If
        If IDFamiliaProducto <> 0 Then
            strSQL = strSQL & " AND vR.IDFamiliaProducto = " & IDFamiliaProducto.ToString
        End If
        If IDLineaVenta <> 0 Then
            strSQL = strSQL & " AND vR.IDLineaVenta = " & IDLineaVenta.ToString
        End If
        If IDProducto <> Nothing Then
            strSQL = strSQL & " AND vR.IDProducto LIKE '" & SqlTexto(IDProducto) & "%'"
        End If
        ' Origin and destination filters exist only in these movement reports.
        If IDOrigen <> Nothing Then
            strSQL = strSQL & " AND vR.IDOrigen = '" & SqlTexto(IDOrigen) & "'"
        End If
        If IDDestino <> Nothing Then
            strSQL = strSQL & " AND vR.IDDestino = '" & SqlTexto(IDDestino) & "'"
        End If

        ' The vID and CP columns are grouped so they can be selected beside the sums. The report
        ' has one row per bodega and product for each distinct set of those values.
        strSQL = strSQL & " GROUP BY vR.IDBodega, vR.NombreBodega, vR.IDCompania, vR.IDProducto, vR.NombreProducto,"
        strSQL = strSQL & " vID.Inventario, vID.Disponible, CP.DiasInventarioSeguro, CP.DiasEntregaProveedor"
        ' The order is fixed. CampoOrdena is not used by these reports.
        strSQL = strSQL & " ORDER BY vR.IDBodega, vR.IDCompania, vR.IDProducto"

        Return (strSQL)
    End Function

    ''' <summary>
    ''' Same structure as _ReporteRequerido, over vSurtido or fSurtido. iTipoReporte 1, 2 and 3
    ''' choose the total, SinUbicacion and EnUbicacion inventory views.
    ''' </summary>
    Private Function _ReporteSurtido(ByVal iTipoReporte As Integer) As String
        Dim strSQL As String
        Dim dFechaHoraBase As Date = CDate("01/01/2005")

        strSQL = "SELECT vR.IDBodega, vR.NombreBodega, vR.IDCompania, vR.IDProducto, vR.NombreProducto, SUM(vR.Cantidad) AS Unidades, SUM(vR.CantidadPorRecibir) "
        strSQL = strSQL & " AS CantidadPorRecibir, vID.Inventario, vID.Disponible, ISNULL(CP.DiasInventarioSeguro, 0) AS DiasInventarioSeguro, ISNULL(CP.DiasEntregaProveedor, 0) "
        strSQL = strSQL & " AS DiasEntregaProveedor"

        Select Case iTipoReporte
            Case 1
                ' When both dates are unset, vSurtido is read. Otherwise fSurtido receives the
                ' range and the base date.
                If FechaHoraInicial = Date.MinValue And FechaHoraFinal = Date.MinValue Then
                    strSQL = strSQL & " FROM vSurtido AS vR INNER JOIN"
                    strSQL = strSQL & " vInventarioDisponibleTotal AS vID ON vR.IDBodega = vID.IDBodega AND vR.IDCompania = vID.IDCompania AND "
                    strSQL = strSQL & " vR.IDProducto = vID.IDProducto LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto  AS CP ON vR.IDBodega = CP.IDBodega AND vR.IDCompania = CP.IDCompania AND vR.IDProducto = CP.IDProducto"
                Else
                    strSQL = strSQL & " FROM fSurtido("
                    strSQL = strSQL & FormateaFechaHora(FechaHoraInicial) & "," & FormateaFechaHora(FechaHoraFinal) & ","
                    strSQL = strSQL & FormateaFecha(dFechaHoraBase) & ")AS vR INNER JOIN"
                    strSQL = strSQL & " vInventarioDisponibleTotal AS vID ON vR.IDBodega = vID.IDBodega AND vR.IDCompania = vID.IDCompania AND "
                    strSQL = strSQL & " vR.IDProducto = vID.IDProducto LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vR.IDBodega = CP.IDBodega AND vR.IDCompania = CP.IDCompania AND vR.IDProducto = CP.IDProducto"
                End If

            Case 2
                If FechaHoraInicial = Date.MinValue And FechaHoraFinal = Date.MinValue Then
                    strSQL = strSQL & " FROM vSurtido AS vR INNER JOIN"
                    strSQL = strSQL & " vInventarioDisponibleSinUbicacion AS vID ON vR.IDBodega = vID.IDBodega AND vR.IDCompania = vID.IDCompania AND "
                    strSQL = strSQL & " vR.IDProducto = vID.IDProducto LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vR.IDBodega = CP.IDBodega AND vR.IDCompania = CP.IDCompania AND vR.IDProducto = CP.IDProducto"
                Else
                    strSQL = strSQL & " FROM fSurtido("
                    strSQL = strSQL & FormateaFechaHora(FechaHoraInicial) & "," & FormateaFechaHora(FechaHoraFinal) & ","
                    strSQL = strSQL & FormateaFecha(dFechaHoraBase) & ")  AS vR INNER JOIN"
                    strSQL = strSQL & " vInventarioDisponibleSinUbicacion AS vID ON vR.IDBodega = vID.IDBodega AND vR.IDCompania = vID.IDCompania AND "
                    strSQL = strSQL & " vR.IDProducto = vID.IDProducto LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vR.IDBodega = CP.IDBodega AND vR.IDCompania = CP.IDCompania AND vR.IDProducto = CP.IDProducto"
                End If
            Case 3
                If FechaHoraInicial = Date.MinValue And FechaHoraFinal = Date.MinValue Then
                    strSQL = strSQL & " FROM vSurtido AS vR INNER JOIN"
                    strSQL = strSQL & " vInventarioDisponibleEnUbicacion AS vID ON vR.IDBodega = vID.IDBodega AND vR.IDCompania = vID.IDCompania AND "
                    strSQL = strSQL & " vR.IDProducto = vID.IDProducto LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vR.IDBodega = CP.IDBodega AND vR.IDCompania = CP.IDCompania AND vR.IDProducto = CP.IDProducto"
                Else
                    strSQL = strSQL & " FROM fSurtido("
                    strSQL = strSQL & FormateaFechaHora(FechaHoraInicial) & "," & FormateaFechaHora(FechaHoraFinal) & ","
                    strSQL = strSQL & FormateaFecha(dFechaHoraBase) & ")  AS vR INNER JOIN"
                    strSQL = strSQL & " vInventarioDisponibleEnUbicacion AS vID ON vR.IDBodega = vID.IDBodega AND vR.IDCompania = vID.IDCompania AND "
                    strSQL = strSQL & " vR.IDProducto = vID.IDProducto LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vR.IDBodega = CP.IDBodega AND vR.IDCompania = CP.IDCompania AND vR.IDProducto = CP.IDProducto"
                End If
        End Select

        ' The filters below mirror _ReporteRequerido and are applied through the vR alias.
        strSQL = strSQL & " WHERE 1 = 1"
        If IDBodega <> 0 Then
            strSQL = strSQL & " AND vR.IDBodega = " & IDBodega.ToString
        End If
        strSQL = strSQL & " AND vR.IDCompania = " & IDCompania.ToString
        ' Same date window plus base-date exception as the requirement report.
        strSQL = strSQL & " AND ((vR.FechaHora >= " & FormateaFechaHora(FechaHoraInicial)
        strSQL = strSQL & " AND vR.FechaHora <= " & FormateaFechaHora(FechaHoraFinal) & ")"
        strSQL = strSQL & " OR (vR.FechaHora = " & FormateaFecha(dFechaHoraBase) & "))"
        strSQL = strSQL & " AND vR.IDBodega in (SELECT IDBodega FROM UsuarioBodegaCompania "
        strSQL = strSQL & " WHERE IDCompania = " & IDCompania.ToString
        strSQL = strSQL & " AND IDUsuario = '" & SqlTexto(IDUsuario) & "')"
        If IDTipoProducto <> 0 Then
            strSQL = strSQL & " AND vR.IDTipoProducto = " & IDTipoProducto.ToString
        End If
        If IDDivisionProducto <> 0 Then
            strSQL = strSQL & " AND vR.IDDivisionProducto = " & IDDivisionProducto.ToString
        End If
        If IDGrupoProducto <> 0 Then
            strSQL = strSQL & " AND vR.IDGrupoProducto = " & IDGrupoProducto.ToString
        End If
        If IDFamiliaProducto <> 0 Then
            strSQL = strSQL & " AND vR.IDFamiliaProducto = " & IDFamiliaProducto.ToString
        End If
        If IDLineaVenta <> 0 Then
            strSQL = strSQL & " AND vR.IDLineaVenta = " & IDLineaVenta.ToString
        End If
        If IDProducto <> Nothing Then
            strSQL = strSQL & " AND vR.IDProducto LIKE '" & SqlTexto(IDProducto) & "%'"
        End If
        If IDOrigen <> Nothing Then
            strSQL = strSQL & " AND vR.IDOrigen = '" & SqlTexto(IDOrigen) & "'"
        End If
        If IDDestino <> Nothing Then
            strSQL = strSQL & " AND vR.IDDestino = '" & SqlTexto(IDDestino) & "'"
        End If

        ' One row per bodega and product for each distinct combination of inventory and
        ' configuration values.
        strSQL = strSQL & " GROUP BY vR.IDBodega, vR.NombreBodega, vR.IDCompania, vR.IDProducto, vR.NombreProducto,"
        strSQL = strSQL & " vID.Inventario, vID.Disponible, CP.DiasInventarioSeguro, CP.DiasEntregaProveedor"
        strSQL = strSQL & " ORDER BY vR.IDBodega, vR.IDCompania, vR.IDProducto"

        Return (strSQL)
    End Function
    ''' <summary>
    ''' Consumption report over vConsumo or fConsumo, aliased vC. It joins the inventory view chosen
    ''' by iTipoReporte and ConfiguracionProducto, with the same filters and grouping as the
    ''' requirement report.
    ''' </summary>
    Private Function _ReporteConsumido(ByVal iTipoReporte As Integer) As String
        Dim strSQL As String
        Dim dFechaHoraBase As Date = CDate("01/01/2005")

        strSQL = "SELECT vC.IDBodega, vC.NombreBodega, vC.IDCompania, vC.IDProducto, vC.NombreProducto, SUM(vC.Cantidad) AS Unidades, SUM(vC.CantidadPorRecibir) "
        strSQL = strSQL & " AS CantidadPorRecibir, vID.Inventario, vID.Disponible, ISNULL(CP.DiasInventarioSeguro, 0) AS DiasInventarioSeguro, ISNULL(CP.DiasEntregaProveedor, 0) "
        strSQL = strSQL & " AS DiasEntregaProveedor"

        ' The cases follow the same 1, 2, 3 mapping to inventory views as the other movement
        ' reports.
        Select Case iTipoReporte
            Case 1 'Muestra Productos Mas Producto En Ubic Anden
                If FechaHoraInicial = Date.MinValue And FechaHoraFinal = Date.MinValue Then
                    strSQL = strSQL & " FROM .vConsumo AS vC INNER JOIN"
                    strSQL = strSQL & " vInventarioDisponibleTotal AS vID ON vC.IDBodega = vID.IDBodega AND vC.IDCompania = vID.IDCompania AND "
                    strSQL = strSQL & " vC.IDProducto = vID.IDProducto LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vC.IDBodega = CP.IDBodega "
                    strSQL = strSQL & " AND vC.IDCompania = CP.IDCompania AND vC.IDProducto = CP.IDProducto"
                Else
                    strSQL = strSQL & " FROM fConsumo("
                    strSQL = strSQL & FormateaFechaHora(FechaHoraInicial) & "," & FormateaFechaHora(FechaHoraFinal) & ","
                    strSQL = strSQL & FormateaFecha(dFechaHoraBase) & ")  AS vC INNER JOIN"
                    strSQL = strSQL & " vInventarioDisponibleTotal AS vID ON vC.IDBodega = vID.IDBodega AND vC.IDCompania = vID.IDCompania AND "
                    strSQL = strSQL & " vC.IDProducto = vID.IDProducto LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vC.IDBodega = CP.IDBodega "
                    strSQL = strSQL & " AND vC.IDCompania = CP.IDCompania AND vC.IDProducto = CP.IDProducto"
                End If
            Case 2 'Muestra Productos Mas Producto Sin Ubic Anden
                If FechaHoraInicial = Date.MinValue And FechaHoraFinal = Date.MinValue Then
                    strSQL = strSQL & " FROM vConsumo AS vC INNER JOIN"
                    strSQL = strSQL & " vInventarioDisponibleSinUbicacion AS vID ON vC.IDBodega = vID.IDBodega AND vC.IDCompania = vID.IDCompania AND "
                    strSQL = strSQL & " vC.IDProducto = vID.IDProducto LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vC.IDBodega = CP.IDBodega "
                    strSQL = strSQL & " AND vC.IDCompania = CP.IDCompania AND vC.IDProducto = CP.IDProducto"
                Else
                    strSQL = strSQL & " FROM fConsumo("
                    strSQL = strSQL & FormateaFechaHora(FechaHoraInicial) & "," & FormateaFechaHora(FechaHoraFinal) & ","
                    strSQL = strSQL & FormateaFecha(dFechaHoraBase) & ")  AS vC INNER JOIN"
                    strSQL = strSQL & " vInventarioDisponibleSinUbicacion AS vID ON vC.IDBodega = vID.IDBodega AND vC.IDCompania = vID.IDCompania AND "
                    strSQL = strSQL & " vC.IDProducto = vID.IDProducto LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vC.IDBodega = CP.IDBodega "
                    strSQL = strSQL & " AND vC.IDCompania = CP.IDCompania AND vC.IDProducto = CP.IDProducto"
                End If
            Case 3 'Ubic Anden En Ubic Anden Los Productos Estan Sin Lote Interno, Y vRequerudo No Muestra Lote Interno, Es Por Ello Que No Se Hace (Producto Mas Producto)
                If FechaHoraInicial = Date.MinValue And FechaHoraFinal = Date.MinValue Then
                    strSQL = strSQL & " FROM vConsumo AS vC INNER JOIN"
                    strSQL = strSQL & " vInventarioDisponibleEnUbicacion AS vID ON vC.IDBodega = vID.IDBodega AND vC.IDCompania = vID.IDCompania AND "
                    strSQL = strSQL & " vC.IDProducto = vID.IDProducto LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vC.IDBodega = CP.IDBodega "
                    strSQL = strSQL & " AND vC.IDCompania = CP.IDCompania AND vC.IDProducto = CP.IDProducto"
                Else
                    strSQL = strSQL & " FROM fConsumo("
                    strSQL = strSQL & FormateaFechaHora(FechaHoraInicial) & "," & FormateaFechaHora(FechaHoraFinal) & ","
                    strSQL = strSQL & FormateaFecha(dFechaHoraBase) & ") AS vC INNER JOIN"
                    strSQL = strSQL & " vInventarioDisponibleEnUbicacion AS vID ON vC.IDBodega = vID.IDBodega AND vC.IDCompania = vID.IDCompania AND "
                    strSQL = strSQL & " vC.IDProducto = vID.IDProducto LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vC.IDBodega = CP.IDBodega "
                    strSQL = strSQL & " AND vC.IDCompania = CP.IDCompania AND vC.IDProducto = CP.IDProducto"
                End If
        End Select
        ' The optional filters are appended after WHERE 1 = 1.
        strSQL = strSQL & " WHERE 1 = 1"
        If IDBodega <> 0 Then
            strSQL = strSQL & " AND vC.IDBodega = " & IDBodega.ToString
        End If
        strSQL = strSQL & " AND vC.IDCompania = " & IDCompania.ToString
        ' Rows inside the window or stamped with the base date are kept.
        strSQL = strSQL & " AND ((vC.FechaHora >= " & FormateaFechaHora(FechaHoraInicial)
        strSQL = strSQL & " AND vC.FechaHora <= " & FormateaFechaHora(FechaHoraFinal) & ")"
        strSQL = strSQL & " OR (vC.FechaHora = " & FormateaFecha(dFechaHoraBase) & "))"
        strSQL = strSQL & " AND vC.IDBodega in (SELECT IDBodega FROM UsuarioBodegaCompania "
        strSQL = strSQL & " WHERE IDCompania = " & IDCompania.ToString
        strSQL = strSQL & " AND IDUsuario = '" & SqlTexto(IDUsuario) & "')"
        If IDTipoProducto <> 0 Then
            strSQL = strSQL & " AND vC.IDTipoProducto = " & IDTipoProducto.ToString
        End If
        If IDDivisionProducto <> 0 Then
            strSQL = strSQL & " AND vC.IDDivisionProducto = " & IDDivisionProducto.ToString
        End If
        If IDGrupoProducto <> 0 Then
            strSQL = strSQL & " AND vC.IDGrupoProducto = " & IDGrupoProducto.ToString
        End If
        If IDFamiliaProducto <> 0 Then
            strSQL = strSQL & " AND vC.IDFamiliaProducto = " & IDFamiliaProducto.ToString
        End If
        If IDLineaVenta <> 0 Then
            strSQL = strSQL & " AND vC.IDLineaVenta = " & IDLineaVenta.ToString
        End If
        If IDProducto <> Nothing Then
            strSQL = strSQL & " AND vC.IDProducto LIKE '" & SqlTexto(IDProducto) & "%'"
        End If
        If IDOrigen <> Nothing Then
            strSQL = strSQL & " AND vC.IDOrigen = '" & SqlTexto(IDOrigen) & "'"
        End If
        If IDDestino <> Nothing Then
            strSQL = strSQL & " AND vC.IDDestino = '" & SqlTexto(IDDestino) & "'"
        End If

        ' Grouping and order match the other movement reports.
        strSQL = strSQL & " GROUP BY vC.IDBodega, vC.NombreBodega, vC.IDCompania, vC.IDProducto, vC.NombreProducto,"
        strSQL = strSQL & " vID.Inventario, vID.Disponible, CP.DiasInventarioSeguro, CP.DiasEntregaProveedor"
        strSQL = strSQL & " ORDER BY vC.IDBodega, vC.IDCompania, vC.IDProducto"

        Return (strSQL)
    End Function
    ''' <summary>
    ''' Adjustment report over vAjuste or fAjuste, aliased vC and built like _ReporteConsumido.
    ''' </summary>
    Private Function _ReporteAjuste(ByVal iTipoReporte As Integer) As String
        Dim strSQL As String
        Dim dFechaHoraBase As Date = CDate("01/01/2005")

        strSQL = "SELECT vC.IDBodega, vC.NombreBodega, vC.IDCompania, vC.IDProducto, vC.NombreProducto, SUM(vC.Cantidad) AS Unidades, SUM(vC.CantidadPorRecibir) "
        strSQL = strSQL & " AS CantidadPorRecibir, vID.Inventario, vID.Disponible, ISNULL(CP.DiasInventarioSeguro, 0) AS DiasInventarioSeguro, ISNULL(CP.DiasEntregaProveedor, 0) "
        strSQL = strSQL & " AS DiasEntregaProveedor"
        ' iTipoReporte picks the inventory view as in the consumption report.
        Select Case iTipoReporte
            Case 1 'Muestra Productos Mas Producto En Ubic Anden
                If FechaHoraInicial = Date.MinValue And FechaHoraFinal = Date.MinValue Then
                    strSQL = strSQL & " FROM vAjuste AS vC INNER JOIN"
                    strSQL = strSQL & " vInventarioDisponibleTotal AS vID ON vC.IDBodega = vID.IDBodega AND vC.IDCompania = vID.IDCompania AND "
                    strSQL = strSQL & " vC.IDProducto = vID.IDProducto LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vC.IDBodega = CP.IDBodega "
                    strSQL = strSQL & " AND vC.IDCompania = CP.IDCompania AND vC.IDProducto = CP.IDProducto"
                Else
                    strSQL = strSQL & " FROM fAjuste("
                    strSQL = strSQL & FormateaFechaHora(FechaHoraInicial) & "," & FormateaFechaHora(FechaHoraFinal) & ","
                    strSQL = strSQL & FormateaFecha(dFechaHoraBase) & ")  AS vC INNER JOIN"
                    strSQL = strSQL & " vInventarioDisponibleTotal AS vID ON vC.IDBodega = vID.IDBodega AND vC.IDCompania = vID.IDCompania AND "
                    strSQL = strSQL & " vC.IDProducto = vID.IDProducto LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vC.IDBodega = CP.IDBodega "
                    strSQL = strSQL & " AND vC.IDCompania = CP.IDCompania AND vC.IDProducto = CP.IDProducto"
                End If
            Case 2 'Muestra Productos Mas Producto Sin Ubic Anden
                If FechaHoraInicial = Date.MinValue And FechaHoraFinal = Date.MinValue Then
                    strSQL = strSQL & " FROM vAjuste AS vC INNER JOIN"
                    strSQL = strSQL & " vInventarioDisponibleSinUbicacion AS vID ON vC.IDBodega = vID.IDBodega AND vC.IDCompania = vID.IDCompania AND "
                    strSQL = strSQL & " vC.IDProducto = vID.IDProducto LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vC.IDBodega = CP.IDBodega "
                    strSQL = strSQL & " AND vC.IDCompania = CP.IDCompania AND vC.IDProducto = CP.IDProducto"
                Else
                    strSQL = strSQL & " FROM fAjuste("
                    strSQL = strSQL & FormateaFechaHora(FechaHoraInicial) & "," & FormateaFechaHora(FechaHoraFinal) & ","
                    strSQL = strSQL & FormateaFecha(dFechaHoraBase) & ") AS vC INNER JOIN"
                    strSQL = strSQL & " vInventarioDisponibleSinUbicacion AS vID ON vC.IDBodega = vID.IDBodega AND vC.IDCompania = vID.IDCompania AND "
                    strSQL = strSQL & " vC.IDProducto = vID.IDProducto LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vC.IDBodega = CP.IDBodega "
                    strSQL = strSQL & " AND vC.IDCompania = CP.IDCompania AND vC.IDProducto = CP.IDProducto"
                End If
            Case 3 'Ubic Anden En Ubic Anden Los Productos Estan Sin Lote Interno, Y vRequerudo No Muestra Lote Interno, Es Por Ello Que No Se Hace (Producto Mas Producto)
                If FechaHoraInicial = Date.MinValue And FechaHoraFinal = Date.MinValue Then
                    strSQL = strSQL & " FROM vAjuste AS vC INNER JOIN"
                    strSQL = strSQL & " vInventarioDisponibleEnUbicacion AS vID ON vC.IDBodega = vID.IDBodega AND vC.IDCompania = vID.IDCompania AND "
                    strSQL = strSQL & " vC.IDProducto = vID.IDProducto LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vC.IDBodega = CP.IDBodega "
                    strSQL = strSQL & " AND vC.IDCompania = CP.IDCompania AND vC.IDProducto = CP.IDProducto"
                Else
                    strSQL = strSQL & " FROM fAjuste("
                    strSQL = strSQL & FormateaFechaHora(FechaHoraInicial) & "," & FormateaFechaHora(FechaHoraFinal) & ","
                    strSQL = strSQL & FormateaFecha(dFechaHoraBase) & ") AS vC INNER JOIN"
                    strSQL = strSQL & " vInventarioDisponibleEnUbicacion AS vID ON vC.IDBodega = vID.IDBodega AND vC.IDCompania = vID.IDCompania AND "
                    strSQL = strSQL & " vC.IDProducto = vID.IDProducto LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vC.IDBodega = CP.IDBodega "
                    strSQL = strSQL & " AND vC.IDCompania = CP.IDCompania AND vC.IDProducto = CP.IDProducto"
                End If
        End Select
        strSQL = strSQL & " WHERE 1 = 1"
        If IDBodega <> 0 Then
            strSQL = strSQL & " AND vC.IDBodega = " & IDBodega.ToString
        End If
        strSQL = strSQL & " AND vC.IDCompania = " & IDCompania.ToString
        ' Same date window and base-date exception as the other movement reports.
        strSQL = strSQL & " AND ((vC.FechaHora >= " & FormateaFechaHora(FechaHoraInicial)
        strSQL = strSQL & " AND vC.FechaHora <= " & FormateaFechaHora(FechaHoraFinal) & ")"
        strSQL = strSQL & " OR (vC.FechaHora = " & FormateaFecha(dFechaHoraBase) & "))"
        strSQL = strSQL & " AND vC.IDBodega in (SELECT IDBodega FROM UsuarioBodegaCompania "
        strSQL = strSQL & " WHERE IDCompania = " & IDCompania.ToString
        strSQL = strSQL & " AND IDUsuario = '" & SqlTexto(IDUsuario) & "')"
        If IDTipoProducto <> 0 Then
            strSQL = strSQL & " AND vC.IDTipoProducto = " & IDTipoProducto.ToString
        End If
        If IDDivisionProducto <> 0 Then
            strSQL = strSQL & " AND vC.IDDivisionProducto = " & IDDivisionProducto.ToString
        End If
        If IDGrupoProducto <> 0 Then
            strSQL = strSQL & " AND vC.IDGrupoProducto = " & IDGrupoProducto.ToString
        End If
        If IDFamiliaProducto <> 0 Then
            strSQL = strSQL & " AND vC.IDFamiliaProducto = " & IDFamiliaProducto.ToString
        End If
        If IDLineaVenta <> 0 Then
            strSQL = strSQL & " AND vC.IDLineaVenta = " & IDLineaVenta.ToString
        End If
        If IDProducto <> Nothing Then
            strSQL = strSQL & " AND vC.IDProducto LIKE '" & SqlTexto(IDProducto) & "%'"
        End If
        If IDOrigen <> Nothing Then
            strSQL = strSQL & " AND vC.IDOrigen = '" & SqlTexto(IDOrigen) & "'"
        End If
        If IDDestino <> Nothing Then
            strSQL = strSQL & " AND vC.IDDestino = '" & SqlTexto(IDDestino) & "'"
        End If

        ' Grouped per bodega and product together with the inventory and configuration values.
        strSQL = strSQL & " GROUP BY vC.IDBodega, vC.NombreBodega, vC.IDCompania, vC.IDProducto, vC.NombreProducto,"
        strSQL = strSQL & " vID.Inventario, vID.Disponible, CP.DiasInventarioSeguro, CP.DiasEntregaProveedor"
        strSQL = strSQL & " ORDER BY vC.IDBodega, vC.IDCompania, vC.IDProducto"

        Return (strSQL)
    End Function
    ''' <summary>
    ''' Reads sources that already carry Inventario and Disponible, so unlike the movement reports
    ''' no vID join is made. Only ConfiguracionProducto is outer-joined, to supply the day counts.
    ''' </summary>
    Private Function _ReporteProductoMasRequerido(ByVal iTipoReporte As Integer) As String
        Dim strSQL As String
        Dim dFechaHoraBase As Date = CDate("01/01/2005")

        ' Sums Unidades and CantidadPorRecibir from the source. Inventario and Disponible are
        ' taken as the source provides them and are grouped.
        strSQL = "SELECT  vP.IDBodega, vP.NombreBodega, vP.IDCompania, vP.IDProducto, vP.NombreProducto, SUM(vP.Unidades) AS Unidades, SUM(vP.CantidadPorRecibir) "
        strSQL = strSQL & " AS CantidadPorRecibir, vP.Inventario, vP.Disponible, ISNULL(CP.DiasInventarioSeguro, 0) AS DiasInventarioSeguro, ISNULL(CP.DiasEntregaProveedor, 0) "
        strSQL = strSQL & " AS DiasEntregaProveedor"
        ' Case 1 reads the InventarioTotal source, case 2 the InventarioSinUbicacion source and
        ' case 3 the InventarioEnUbicacion source.
        Select Case iTipoReporte
            Case 1
                ' The view is used when both dates are unset; otherwise the table function
                ' receives the start, the end and the base date.
                If FechaHoraInicial = Date.MinValue And FechaHoraFinal = Date.MinValue Then
                    strSQL = strSQL & " FROM vProductoMasRequeridoInventarioTotal AS vP LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vP.IDBodega = CP.IDBodega "
                    strSQL = strSQL & " AND vP.IDCompania = CP.IDCompania AND vP.IDProducto = CP.IDProducto"
                Else
                    strSQL = strSQL & " FROM fProductoMasRequeridoInventarioTotal("
                    strSQL = strSQL & FormateaFechaHora(FechaHoraInicial) & "," & FormateaFechaHora(FechaHoraFinal) & ","
                    strSQL = strSQL & FormateaFecha(dFechaHoraBase) & ") AS vP LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vP.IDBodega = CP.IDBodega "
                    strSQL = strSQL & " AND vP.IDCompania = CP.IDCompania AND vP.IDProducto = CP.IDProducto"
                End If
            Case 2 'Muestra Productos Mas Producto Sin Ubic Anden
                If FechaHoraInicial = Date.MinValue And FechaHoraFinal = Date.MinValue Then
                    strSQL = strSQL & " FROM vProductoMasRequeridoInventarioSinUbicacion AS vP LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vP.IDBodega = CP.IDBodega "
                    strSQL = strSQL & " AND vP.IDCompania = CP.IDCompania AND vP.IDProducto = CP.IDProducto"
                Else
                    strSQL = strSQL & " FROM fProductoMasRequeridoInventarioSinUbicacion("
                    strSQL = strSQL & FormateaFechaHora(FechaHoraInicial) & "," & FormateaFechaHora(FechaHoraFinal) & ","
                    strSQL = strSQL & FormateaFecha(dFechaHoraBase) & ")  AS vP LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vP.IDBodega = CP.IDBodega "
                    strSQL = strSQL & " AND vP.IDCompania = CP.IDCompania AND vP.IDProducto = CP.IDProducto"
                End If
            Case 3 'Muestra Productos Mas Producto En Ubic Anden
                If FechaHoraInicial = Date.MinValue And FechaHoraFinal = Date.MinValue Then
                    strSQL = strSQL & " FROM vProductoMasRequeridoInventarioEnUbicacion AS vP LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vP.IDBodega = CP.IDBodega "
                    strSQL = strSQL & " AND vP.IDCompania = CP.IDCompania AND vP.IDProducto = CP.IDProducto"
                Else
                    strSQL = strSQL & " FROM fProductoMasRequeridoInventarioEnUbicacion("
                    strSQL = strSQL & FormateaFechaHora(FechaHoraInicial) & "," & FormateaFechaHora(FechaHoraFinal) & ","
                    strSQL = strSQL & FormateaFecha(dFechaHoraBase) & ")  AS vP LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vP.IDBodega = CP.IDBodega "
                    strSQL = strSQL & " AND vP.IDCompania = CP.IDCompania AND vP.IDProducto = CP.IDProducto"
                End If
        End Select

        ' The filters match those of the movement reports and are applied through the vP alias.
        strSQL = strSQL & " WHERE 1 = 1"
        If IDBodega <> 0 Then
            strSQL = strSQL & " AND vP.IDBodega = " & IDBodega.ToString
        End If
        strSQL = strSQL & " AND vP.IDCompania = " & IDCompania.ToString
        strSQL = strSQL & " AND ((vP.FechaHora >= " & FormateaFechaHora(FechaHoraInicial)
        strSQL = strSQL & " AND vP.FechaHora <= " & FormateaFechaHora(FechaHoraFinal) & ")"
        strSQL = strSQL & " OR (vP.FechaHora = " & FormateaFecha(dFechaHoraBase) & "))"
        strSQL = strSQL & " AND vP.IDBodega in (SELECT IDBodega FROM UsuarioBodegaCompania "
        strSQL = strSQL & " WHERE IDCompania = " & IDCompania.ToString
        strSQL = strSQL & " AND IDUsuario = '" & SqlTexto(IDUsuario) & "')"
        If IDTipoProducto <> 0 Then
            strSQL = strSQL & " AND vP.IDTipoProducto = " & IDTipoProducto.ToString
        End If
        If IDDivisionProducto <> 0 Then
            strSQL = strSQL & " AND vP.IDDivisionProducto = " & IDDivisionProducto.ToString
        End If
        If IDGrupoProducto <> 0 Then
            strSQL = strSQL & " AND vP.IDGrupoProducto = " & IDGrupoProducto.ToString
        End If
        If IDFamiliaProducto <> 0 Then
            strSQL = strSQL & " AND vP.IDFamiliaProducto = " & IDFamiliaProducto.ToString
        End If
        If IDLineaVenta <> 0 Then
            strSQL = strSQL & " AND vP.IDLineaVenta = " & IDLineaVenta.ToString
        End If
        If IDProducto <> Nothing Then
            strSQL = strSQL & " AND vP.IDProducto LIKE '" & SqlTexto(IDProducto) & "%'"
        End If
        If IDOrigen <> Nothing Then
            strSQL = strSQL & " AND vP.IDOrigen = '" & SqlTexto(IDOrigen) & "'"
        End If
        If IDDestino <> Nothing Then
            strSQL = strSQL & " AND vP.IDDestino = '" & SqlTexto(IDDestino) & "'"
        End If

        ' Inventario and Disponible are grouped because they are selected without aggregation.
        strSQL = strSQL & " GROUP BY vP.IDBodega, vP.NombreBodega, vP.IDCompania, vP.IDProducto, vP.NombreProducto,"
        strSQL = strSQL & " vP.Inventario, vP.Disponible, CP.DiasInventarioSeguro, CP.DiasEntregaProveedor"
        strSQL = strSQL & " ORDER BY vP.IDBodega, vP.IDCompania, vP.IDProducto"

        Return (strSQL)
    End Function
    ''' <summary>
    ''' Same pattern as _ReporteProductoMasRequerido, using the ProductoMasSurtido views and
    ''' functions.
    ''' </summary>
    Private Function _ReporteProductoMasSurtido(ByVal iTipoReporte As Integer) As String
        Dim strSQL As String
        Dim dFechaHoraBase As Date = CDate("01/01/2005")

        strSQL = "SELECT vP.IDBodega, vP.NombreBodega, vP.IDCompania, vP.IDProducto, vP.NombreProducto, SUM(vP.Unidades) AS Unidades, SUM(vP.CantidadPorRecibir) "
        strSQL = strSQL & " AS CantidadPorRecibir, vP.Inventario, vP.Disponible, ISNULL(CP.DiasInventarioSeguro, 0) AS DiasInventarioSeguro, ISNULL(CP.DiasEntregaProveedor, 0) "
        strSQL = strSQL & " AS DiasEntregaProveedor"
        ' Cases 1, 2 and 3 read the total, SinUbicacion and EnUbicacion sources.
        Select Case iTipoReporte
            Case 1 'Muestra Productos Mas Producto En Ubic Anden
                If FechaHoraInicial = Date.MinValue And FechaHoraFinal = Date.MinValue Then
                    strSQL = strSQL & " FROM vProductoMasSurtidoInventarioTotal AS vP LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vP.IDBodega = CP.IDBodega "
                    strSQL = strSQL & " AND vP.IDCompania = CP.IDCompania AND vP.IDProducto = CP.IDProducto"
                Else
                    strSQL = strSQL & " FROM fProductoMasSurtidoInventarioTotal("
                    strSQL = strSQL & FormateaFechaHora(FechaHoraInicial) & "," & FormateaFechaHora(FechaHoraFinal) & ","
                    strSQL = strSQL & FormateaFecha(dFechaHoraBase) & ")  AS vP LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vP.IDBodega = CP.IDBodega "
                    strSQL = strSQL & " AND vP.IDCompania = CP.IDCompania AND vP.IDProducto = CP.IDProducto"
                End If
            Case 2 'Muestra Productos Mas Producto Sin Ubic Anden
                If FechaHoraInicial = Date.MinValue And FechaHoraFinal = Date.MinValue Then
                    strSQL = strSQL & " FROM vProductoMasSurtidoInventarioSinUbicacion AS vP LEFT OUTER JOIN"
                    strSQL = strSQL & "  ConfiguracionProducto AS CP ON vP.IDBodega = CP.IDBodega "
                    strSQL = strSQL & " AND vP.IDCompania = CP.IDCompania AND vP.IDProducto = CP.IDProducto"
                Else
                    strSQL = strSQL & " FROM fProductoMasSurtidoInventarioSinUbicacion("
                    strSQL = strSQL & FormateaFechaHora(FechaHoraInicial) & "," & FormateaFechaHora(FechaHoraFinal) & ","
                    strSQL = strSQL & FormateaFecha(dFechaHoraBase) & ")  AS vP LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vP.IDBodega = CP.IDBodega "
                    strSQL = strSQL & " AND vP.IDCompania = CP.IDCompania AND vP.IDProducto = CP.IDProducto"
                End If
            Case 3 'Muestra Productos Mas Producto En Ubic Anden
                If FechaHoraInicial = Date.MinValue And FechaHoraFinal = Date.MinValue Then
                    strSQL = strSQL & " FROM vProductoMasSurtidoInventarioEnUbicacion AS vP LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vP.IDBodega = CP.IDBodega "
                    strSQL = strSQL & " AND vP.IDCompania = CP.IDCompania AND vP.IDProducto = CP.IDProducto"
                Else
                    strSQL = strSQL & " FROM fProductoMasSurtidoInventarioEnUbicacion("
                    strSQL = strSQL & FormateaFechaHora(FechaHoraInicial) & "," & FormateaFechaHora(FechaHoraFinal) & ","
                    strSQL = strSQL & FormateaFecha(dFechaHoraBase) & ") AS vP LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vP.IDBodega = CP.IDBodega "
                    strSQL = strSQL & " AND vP.IDCompania = CP.IDCompania AND vP.IDProducto = CP.IDProducto"
                End If
        End Select

        ' The filter chain is identical to that of the other ProductoMas reports.
        strSQL = strSQL & " WHERE 1 = 1"
        If IDBodega <> 0 Then
            strSQL = strSQL & " AND vP.IDBodega = " & IDBodega.ToString
        End If
        strSQL = strSQL & " AND vP.IDCompania = " & IDCompania.ToString
        strSQL = strSQL & " AND ((vP.FechaHora >= " & FormateaFechaHora(FechaHoraInicial)
        strSQL = strSQL & " AND vP.FechaHora <= " & FormateaFechaHora(FechaHoraFinal) & ")"
        strSQL = strSQL & " OR (vP.FechaHora = " & FormateaFecha(dFechaHoraBase) & "))"
        strSQL = strSQL & " AND vP.IDBodega in (SELECT IDBodega FROM UsuarioBodegaCompania "
        strSQL = strSQL & " WHERE IDCompania = " & IDCompania.ToString
        strSQL = strSQL & " AND IDUsuario = '" & SqlTexto(IDUsuario) & "')"
        If IDTipoProducto <> 0 Then
            strSQL = strSQL & " AND vP.IDTipoProducto = " & IDTipoProducto.ToString
        End If
        If IDDivisionProducto <> 0 Then
            strSQL = strSQL & " AND vP.IDDivisionProducto = " & IDDivisionProducto.ToString
        End If
        If IDGrupoProducto <> 0 Then
            strSQL = strSQL & " AND vP.IDGrupoProducto = " & IDGrupoProducto.ToString
        End If
        If IDFamiliaProducto <> 0 Then
            strSQL = strSQL & " AND vP.IDFamiliaProducto = " & IDFamiliaProducto.ToString
        End If
        If IDLineaVenta <> 0 Then
            strSQL = strSQL & " AND vP.IDLineaVenta = " & IDLineaVenta.ToString
        End If
        If IDProducto <> Nothing Then
            strSQL = strSQL & " AND vP.IDProducto LIKE '" & SqlTexto(IDProducto) & "%'"
        End If
        If IDOrigen <> Nothing Then
            strSQL = strSQL & " AND vP.IDOrigen = '" & SqlTexto(IDOrigen) & "'"
        End If
        If IDDestino <> Nothing Then
            strSQL = strSQL & " AND vP.IDDestino = '" & SqlTexto(IDDestino) & "'"
        End If

        ' One row per bodega and product for each distinct set of inventory and configuration
        ' values.
        strSQL = strSQL & " GROUP BY vP.IDBodega, vP.NombreBodega, vP.IDCompania, vP.IDProducto, vP.NombreProducto,"
        strSQL = strSQL & " vP.Inventario, vP.Disponible, CP.DiasInventarioSeguro, CP.DiasEntregaProveedor"
        strSQL = strSQL & " ORDER BY vP.IDBodega, vP.IDCompania, vP.IDProducto"

        Return (strSQL)
    End Function
    ''' <summary>
    ''' Same pattern, using the ProductoMasConsumo views and functions.
    ''' </summary>
    Private Function _ReporteProductoMasConsumido(ByVal iTipoReporte As Integer) As String
        Dim strSQL As String
        Dim dFechaHoraBase As Date = CDate("01/01/2005")

        strSQL = "SELECT vP.IDBodega, vP.NombreBodega, vP.IDCompania, vP.IDProducto, vP.NombreProducto, SUM(vP.Unidades) AS Unidades, SUM(vP.CantidadPorRecibir) "
        strSQL = strSQL & " AS CantidadPorRecibir, vP.Inventario, vP.Disponible, ISNULL(CP.DiasInventarioSeguro, 0) AS DiasInventarioSeguro, ISNULL(CP.DiasEntregaProveedor, 0) "
        strSQL = strSQL & " AS DiasEntregaProveedor"
        ' The cases map to the three inventory variants of the consumption source.
        Select Case iTipoReporte
            Case 1 'Muestra Productos Mas Producto En Ubic Anden
                If FechaHoraInicial = Date.MinValue And FechaHoraFinal = Date.MinValue Then
                    strSQL = strSQL & " FROM vProductoMasConsumoInventarioTotal AS vP LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vP.IDBodega = CP.IDBodega "
                    strSQL = strSQL & " AND vP.IDCompania = CP.IDCompania AND vP.IDProducto = CP.IDProducto"
                Else
                    strSQL = strSQL & " FROM fProductoMasConsumoInventarioTotal("
                    strSQL = strSQL & FormateaFechaHora(FechaHoraInicial) & "," & FormateaFechaHora(FechaHoraFinal) & ","
                    strSQL = strSQL & FormateaFecha(dFechaHoraBase) & ")  AS vP LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vP.IDBodega = CP.IDBodega "
                    strSQL = strSQL & " AND vP.IDCompania = CP.IDCompania AND vP.IDProducto = CP.IDProducto"
                End If
            Case 2 'Muestra Productos Mas Producto Sin Ubic Anden
                If FechaHoraInicial = Date.MinValue And FechaHoraFinal = Date.MinValue Then
                    strSQL = strSQL & " FROM vProductoMasConsumoInventarioSinUbicacion AS vP LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vP.IDBodega = CP.IDBodega "
                    strSQL = strSQL & " AND vP.IDCompania = CP.IDCompania AND vP.IDProducto = CP.IDProducto"
                Else
                    strSQL = strSQL & " FROM fProductoMasConsumoInventarioSinUbicacion("
                    strSQL = strSQL & FormateaFechaHora(FechaHoraInicial) & "," & FormateaFechaHora(FechaHoraFinal) & ","
                    strSQL = strSQL & FormateaFecha(dFechaHoraBase) & ")  AS vP LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vP.IDBodega = CP.IDBodega "
                    strSQL = strSQL & " AND vP.IDCompania = CP.IDCompania AND vP.IDProducto = CP.IDProducto"
                End If
            Case 3 'Muestra Productos Mas Producto En Ubic Anden
                If FechaHoraInicial = Date.MinValue And FechaHoraFinal = Date.MinValue Then
                    strSQL = strSQL & " FROM vProductoMasConsumoInventarioEnUbicacion AS vP LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vP.IDBodega = CP.IDBodega "
                    strSQL = strSQL & " AND vP.IDCompania = CP.IDCompania AND vP.IDProducto = CP.IDProducto"
                Else
                    strSQL = strSQL & " FROM fProductoMasConsumoInventarioEnUbicacion("
                    strSQL = strSQL & FormateaFechaHora(FechaHoraInicial) & "," & FormateaFechaHora(FechaHoraFinal) & ","
                    strSQL = strSQL & FormateaFecha(dFechaHoraBase) & ")  AS vP LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vP.IDBodega = CP.IDBodega "
                    strSQL = strSQL & " AND vP.IDCompania = CP.IDCompania AND vP.IDProducto = CP.IDProducto"
                End If
        End Select

        ' Company, date window, user bodegas and optional filters, as in the other ProductoMas
        ' reports.
        strSQL = strSQL & " WHERE 1 = 1"
        If IDBodega <> 0 Then
            strSQL = strSQL & " AND vP.IDBodega = " & IDBodega.ToString
        End If
        strSQL = strSQL & " AND vP.IDCompania = " & IDCompania.ToString
        strSQL = strSQL & " AND ((vP.FechaHora >= " & FormateaFechaHora(FechaHoraInicial)
        strSQL = strSQL & " AND vP.FechaHora <= " & FormateaFechaHora(FechaHoraFinal) & ")"
        strSQL = strSQL & " OR (vP.FechaHora = " & FormateaFecha(dFechaHoraBase) & "))"
        strSQL = strSQL & " AND vP.IDBodega in (SELECT IDBodega FROM UsuarioBodegaCompania "
        strSQL = strSQL & " WHERE IDCompania = " & IDCompania.ToString
        strSQL = strSQL & " AND IDUsuario = '" & SqlTexto(IDUsuario) & "')"
        If IDTipoProducto <> 0 Then
            strSQL = strSQL & " AND vP.IDTipoProducto = " & IDTipoProducto.ToString
        End If
        If IDDivisionProducto <> 0 Then
            strSQL = strSQL & " AND vP.IDDivisionProducto = " & IDDivisionProducto.ToString
        End If
        If IDGrupoProducto <> 0 Then
            strSQL = strSQL & " AND vP.IDGrupoProducto = " & IDGrupoProducto.ToString
        End If
        If IDFamiliaProducto <> 0 Then
            strSQL = strSQL & " AND vP.IDFamiliaProducto = " & IDFamiliaProducto.ToString
        End If
        If IDLineaVenta <> 0 Then
            strSQL = strSQL & " AND vP.IDLineaVenta = " & IDLineaVenta.ToString
        End If
        If IDProducto <> Nothing Then
            strSQL = strSQL & " AND vP.IDProducto LIKE '" & SqlTexto(IDProducto) & "%'"
        End If
        If IDOrigen <> Nothing Then
            strSQL = strSQL & " AND vP.IDOrigen = '" & SqlTexto(IDOrigen) & "'"
        End If
        If IDDestino <> Nothing Then
            strSQL = strSQL & " AND vP.IDDestino = '" & SqlTexto(IDDestino) & "'"
        End If

        ' Grouped and ordered like the other ProductoMas reports.
        strSQL = strSQL & " GROUP BY vP.IDBodega, vP.NombreBodega, vP.IDCompania, vP.IDProducto, vP.NombreProducto,"
        strSQL = strSQL & " vP.Inventario, vP.Disponible, CP.DiasInventarioSeguro, CP.DiasEntregaProveedor"
        strSQL = strSQL & " ORDER BY vP.IDBodega, vP.IDCompania, vP.IDProducto"


        Return (strSQL)
    End Function

    ''' <summary>
    ''' Same pattern, using the ProductoMasAjuste views and functions.
    ''' </summary>
    Private Function _ReporteProductoMasAjuste(ByVal iTipoReporte As Integer) As String
        Dim strSQL As String
        Dim dFechaHoraBase As Date = CDate("01/01/2005")

        strSQL = "SELECT vP.IDBodega, vP.NombreBodega, vP.IDCompania, vP.IDProducto, vP.NombreProducto, SUM(vP.Unidades) AS Unidades, SUM(vP.CantidadPorRecibir) "
        strSQL = strSQL & " AS CantidadPorRecibir, vP.Inventario, vP.Disponible, ISNULL(CP.DiasInventarioSeguro, 0) AS DiasInventarioSeguro, ISNULL(CP.DiasEntregaProveedor, 0) "
        strSQL = strSQL & " AS DiasEntregaProveedor"
        ' The cases map to the three inventory variants of the adjustment source.
        Select Case iTipoReporte
            Case 1 'Muestra Productos Mas Producto En Ubic Anden
                If FechaHoraInicial = Date.MinValue And FechaHoraFinal = Date.MinValue Then
                    strSQL = strSQL & " FROM vProductoMasAjusteInventarioTotal AS vP LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vP.IDBodega = CP.IDBodega"
                    strSQL = strSQL & " AND vP.IDCompania = CP.IDCompania AND vP.IDProducto = CP.IDProducto"
                Else
                    strSQL = strSQL & " FROM fProductoMasAjusteInventarioTotal("
                    strSQL = strSQL & FormateaFechaHora(FechaHoraInicial) & "," & FormateaFechaHora(FechaHoraFinal) & ","
                    strSQL = strSQL & FormateaFecha(dFechaHoraBase) & ") AS vP LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vP.IDBodega = CP.IDBodega"
                    strSQL = strSQL & " AND vP.IDCompania = CP.IDCompania AND vP.IDProducto = CP.IDProducto"
                End If
            Case 2 'Muestra Productos Mas Producto Sin Ubic Anden
                If FechaHoraInicial = Date.MinValue And FechaHoraFinal = Date.MinValue Then
                    strSQL = strSQL & " FROM vProductoMasAjusteInventarioSinUbicacion AS vP LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vP.IDBodega = CP.IDBodega"
                    strSQL = strSQL & " AND vP.IDCompania = CP.IDCompania AND vP.IDProducto = CP.IDProducto"
                Else
                    strSQL = strSQL & " FROM fProductoMasAjusteInventarioSinUbicacion("
                    strSQL = strSQL & FormateaFechaHora(FechaHoraInicial) & "," & FormateaFechaHora(FechaHoraFinal) & ","
                    strSQL = strSQL & FormateaFecha(dFechaHoraBase) & ") AS vP LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vP.IDBodega = CP.IDBodega"
                    strSQL = strSQL & " AND vP.IDCompania = CP.IDCompania AND vP.IDProducto = CP.IDProducto"
                End If
            Case 3 'Muestra Productos Mas Producto En Ubic Anden
                If FechaHoraInicial = Date.MinValue And FechaHoraFinal = Date.MinValue Then
                    strSQL = strSQL & " FROM vProductoMasAjusteInventarioEnUbicacion AS vP LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vP.IDBodega = CP.IDBodega"
                    strSQL = strSQL & " AND vP.IDCompania = CP.IDCompania AND vP.IDProducto = CP.IDProducto"
                Else
                    strSQL = strSQL & " FROM fProductoMasAjusteInventarioEnUbicacion("
                    strSQL = strSQL & FormateaFechaHora(FechaHoraInicial) & "," & FormateaFechaHora(FechaHoraFinal) & ","
                    strSQL = strSQL & FormateaFecha(dFechaHoraBase) & ") AS vP LEFT OUTER JOIN"
                    strSQL = strSQL & " ConfiguracionProducto AS CP ON vP.IDBodega = CP.IDBodega"
                    strSQL = strSQL & " AND vP.IDCompania = CP.IDCompania AND vP.IDProducto = CP.IDProducto"
                End If
        End Select

        ' The identical filter chain, applied to vP.
        strSQL = strSQL & " WHERE 1 = 1"
        If IDBodega <> 0 Then
            strSQL = strSQL & " AND vP.IDBodega = " & IDBodega.ToString
        End If
        strSQL = strSQL & " AND vP.IDCompania = " & IDCompania.ToString
        strSQL = strSQL & " AND ((vP.FechaHora >= " & FormateaFechaHora(FechaHoraInicial)
        strSQL = strSQL & " AND vP.FechaHora <= " & FormateaFechaHora(FechaHoraFinal) & ")"
        strSQL = strSQL & " OR (vP.FechaHora = " & FormateaFecha(dFechaHoraBase) & "))"
        strSQL = strSQL & " AND vP.IDBodega in (SELECT IDBodega FROM UsuarioBodegaCompania "
        strSQL = strSQL & " WHERE IDCompania = " & IDCompania.ToString
        strSQL = strSQL & " AND IDUsuario = '" & SqlTexto(IDUsuario) & "')"
        If IDTipoProducto <> 0 Then
            strSQL = strSQL & " AND vP.IDTipoProducto = " & IDTipoProducto.ToString
        End If
        If IDDivisionProducto <> 0 Then
            strSQL = strSQL & " AND vP.IDDivisionProducto = " & IDDivisionProducto.ToString
        End If
        If IDGrupoProducto <> 0 Then
            strSQL = strSQL & " AND vP.IDGrupoProducto = " & IDGrupoProducto.ToString
        End If
        If IDFamiliaProducto <> 0 Then
            strSQL = strSQL & " AND vP.IDFamiliaProducto = " & IDFamiliaProducto.ToString
        End If
        If IDLineaVenta <> 0 Then
            strSQL = strSQL & " AND vP.IDLineaVenta = " & IDLineaVenta.ToString
        End If
        If IDProducto <> Nothing Then
            strSQL = strSQL & " AND vP.IDProducto LIKE '" & SqlTexto(IDProducto) & "%'"
        End If
        If IDOrigen <> Nothing Then
            strSQL = strSQL & " AND vP.IDOrigen = '" & SqlTexto(IDOrigen) & "'"
        End If
        If IDDestino <> Nothing Then
            strSQL = strSQL & " AND vP.IDDestino = '" & SqlTexto(IDDestino) & "'"
        End If

        ' Grouped and ordered by bodega, company and product.
        strSQL = strSQL & " GROUP BY vP.IDBodega, vP.NombreBodega, vP.IDCompania, vP.IDProducto, vP.NombreProducto,"
        strSQL = strSQL & " vP.Inventario, vP.Disponible, CP.DiasInventarioSeguro, CP.DiasEntregaProveedor"
        strSQL = strSQL & " ORDER BY vP.IDBodega, vP.IDCompania, vP.IDProducto"


        Return (strSQL)
    End Function

    ''' <summary>
    ''' Maps each TipoConsulta member to its builder and returns that builder's text. The Reporte
    ''' members pass 1, 2 or 3 to select the inventory source. A value outside the enum leaves
    ''' strSQL as Nothing.
    ''' </summary>
    Private Function _CreaCadenaSeleccion(ByVal OpcionConsulta As TipoConsulta) As String
        Dim strSQL As String

        ' Members are matched by value, so the order of the Case lines does not matter. The
        ' Surtido group lists En before Sin but still passes 3 and 2 to the right cases.
        Select Case OpcionConsulta
            Case TipoConsulta.ReportePorLoteProveedor
                strSQL = _ReportePorLoteProveedor()
            Case TipoConsulta.ProductoEdoCalidadConUbicAnden
                strSQL = _ProductoEdoCalidadConUbicAnden()
            Case TipoConsulta.ProductoMasProductoEdoCalidadConUbicAnden
                strSQL = _ProductoMasProductoEdoCalidadConUbicAnden()
            Case TipoConsulta.ProductoEdoCalidadSinUbicAnden
                strSQL = _ProductoEdoCalidadSinUbicAnden()
            Case TipoConsulta.ProductoMasProductoEdoCalidadSinUbicAnden
                strSQL = _ProductoMasProductoEdoCalidadSinUbicAnden()
            Case TipoConsulta.ProductoEdoCalidadEnUbicAnden
                strSQL = _ProductoEdoCalidadEnUbicAnden()
            Case TipoConsulta.ProductoMasProductoEdoCalidadEnUbicAnden
                strSQL = _ProductoMasProductoEdoCalidadEnUbicAnden()
            Case TipoConsulta.Asignados
                strSQL = _Asignados()
            Case TipoConsulta.InventarioDisponible
                strSQL = _InventarioDisponible()

            Case TipoConsulta.DiferenciaInventarioBodega
                strSQL = _DiferenciaInventarioBodega()
            Case TipoConsulta.DiferenciaAsignadoEnInventarioBodega
                strSQL = _DiferenciaAsignadoEnInventarioBodega()
            Case TipoConsulta.InventarioBodegaDisponible
                strSQL = _InventarioBodegaDisponible()

            'Consulta Para Reporte De Requerido
            Case TipoConsulta.ReporteRequeridoConUbicAnden
                strSQL = _ReporteRequerido(1)
            Case TipoConsulta.ReporteRequeridoSinUbicAnden
                strSQL = _ReporteRequerido(2)
            Case TipoConsulta.ReporteRequeridoEnUbicAnden
                strSQL = _ReporteRequerido(3)
            'Consulta Para Reporte De Surtido
            Case TipoConsulta.ReporteSurtidoConUbicAnden
                strSQL = _ReporteSurtido(1)
            Case TipoConsulta.ReporteSurtidoEnUbicAnden
                strSQL = _ReporteSurtido(3)
            Case TipoConsulta.ReporteSurtidoSinUbicAnden
                strSQL = _ReporteSurtido(2)
            'Consulta Para Reporte De Consumido
            Case TipoConsulta.ReporteConsumidoConUbicAnden
                strSQL = _ReporteConsumido(1)
            Case TipoConsulta.ReporteConsumidoSinUbicAnden
                strSQL = _ReporteConsumido(2)
            Case TipoConsulta.ReporteConsumidoEnUbicAnden
                strSQL = _ReporteConsumido(3)
            'Consulta Para Reporte De Ajuste
            Case TipoConsulta.ReporteAjusteConUbicAnden
                strSQL = _ReporteAjuste(1)
            Case TipoConsulta.ReporteAjusteSinUbicAnden
                strSQL = _ReporteAjuste(2)
            Case TipoConsulta.ReporteAjusteEnUbicAnden
                strSQL = _ReporteAjuste(3)
            'Consulta Para Reporte De Producto Mas Requerido
            Case TipoConsulta.ReporteProductoMasRequeridoConUbicAnden
                strSQL = _ReporteProductoMasRequerido(1)
            Case TipoConsulta.ReporteProductoMasRequeridoSinUbicAnden
                strSQL = _ReporteProductoMasRequerido(2)
            Case TipoConsulta.ReporteProductoMasRequeridoEnUbicAnden
                strSQL = _ReporteProductoMasRequerido(3)
            'Consulta Para Reporte De Producto Mas Surtido
            Case TipoConsulta.ReporteProductoMasSurtidoConUbicAnden
                strSQL = _ReporteProductoMasSurtido(1)
            Case TipoConsulta.ReporteProductoMasSurtidoSinUbicAnden
                strSQL = _ReporteProductoMasSurtido(2)
            Case TipoConsulta.ReporteProductoMasSurtidoEnUbicAnden
                strSQL = _ReporteProductoMasSurtido(3)
            'Consulta Para Reporte De Producto Mas ConsumidoProducto
            Case TipoConsulta.ReporteProductoMasConsumidoConUbicAnden
                strSQL = _ReporteProductoMasConsumido(1)
            Case TipoConsulta.ReporteProductoMasConsumidoSinUbicAnden
                strSQL = _ReporteProductoMasConsumido(2)
            Case TipoConsulta.ReporteProductoMasConsumidoEnUbicAnden
                strSQL = _ReporteProductoMasConsumido(3)
            'Consulta Para Reporte De Producto Mas Ajuste
            Case TipoConsulta.ReporteProductoMasAjusteConUbicAnden
                strSQL = _ReporteProductoMasAjuste(1)
            Case TipoConsulta.ReporteProductoMasAjusteSinUbicAnden
                strSQL = _ReporteProductoMasAjuste(2)
            Case TipoConsulta.ReporteProductoMasAjusteEnUbicAnden
                strSQL = _ReporteProductoMasAjuste(3)
        End Select

        ' Only text is produced here; _Selecciona(OpcionConsulta) executes it.
        Return (strSQL)
    End Function

    ''' <summary>
    ''' Runs the text chosen by OpcionConsulta and returns the DataSet, naming its table
    ''' InventarioBodega whichever query produced it.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Dim strConnSQL As Object
        Dim strSQL As String
        Dim dts As DataSet

        strConnSQL = TipoDB("strConnSQL")
        ' All properties and ordering fields read by the chosen builder must be set before this
        ' call, because the builder reads them while it concatenates.
        strSQL = _CreaCadenaSeleccion(OpcionConsulta)


        ' Same routing as the plain _Selecciona: Comando, then Conexion, then the default path.
        If _EsTransaccion = True Then
            dts = strConnSQL.SeleccionaDB(strSQL, "InventarioBodega", Comando)
        ElseIf _ConConexion Then
            dts = strConnSQL.SeleccionaDB(strSQL, "InventarioBodega", Conexion)
        Else
            dts = strConnSQL.SeleccionaDB(strSQL, "InventarioBodega")
        End If

        _Err = strConnSQL.Err
        _ErrorStr = strConnSQL.ErrorStr

        Return (dts)
    End Function

    ''' <summary>
    ''' Reads the rows whose eight key columns equal the current properties, together with product,
    ''' container and quality names. _SeleccionaProceso uses it to reload one record.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim strConnSQL As Object
        Dim strSQL As String
        Dim dts As DataSet

        strConnSQL = TipoDB("strConnSQL")

        strSQL = "SELECT  IB.IDBodega, IB.IDCompania, IB.IDProducto, P.Nombre AS NombreP, IB.IDTipoContenedor, TC.Nombre AS NombreTC, IB.IDEstadoCalidad, EC.Nombre AS NombreEC, "
        strSQL = strSQL & " IB.LoteInterno, IB.CajaXConjunto, IB.UnidadXCaja, IB.Asignado, IB.Inventario"
        strSQL = strSQL & " FROM InventarioBodega AS IB INNER JOIN"
        strSQL = strSQL & " Producto AS P ON IB.IDCompania = P.IDCompania AND IB.IDProducto = P.IDProducto INNER JOIN"
        strSQL = strSQL & " TipoContenedor AS TC ON IB.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN"
        strSQL = strSQL & " EstadoCalidad AS EC ON IB.IDEstadoCalidad = EC.IDEstadoCalidad"
        strSQL = strSQL & " WHERE IB.IDBodega = " & IDBodega.ToString
        strSQL = strSQL & " AND IB.IDCompania = " & IDCompania.ToString
        strSQL = strSQL & " AND IB.IDProducto = '" & SqlTexto(IDProducto) & "'"
        strSQL = strSQL & " AND IB.IDTipoContenedor = " & IDTipoContenedor.ToString
        strSQL = strSQL & " AND IB.IDEstadoCalidad = '" & SqlTexto(IDEstadoCalidad) & "'"
        ' LoteInterno must hold a value, because ToString is called on it.
        strSQL = strSQL & " AND LoteInterno = '" & SqlTexto(LoteInterno.ToString) & "'"
        strSQL = strSQL & " AND CajaXConjunto = " & CajaXConjunto.ToString
        strSQL = strSQL & " AND UnidadXCaja = " & UnidadXCaja.ToString

        ' Routing follows the Comando, Conexion, default order.
        If _EsTransaccion = True Then
            dts = strConnSQL.SeleccionaDB(strSQL, "InventarioBodega", Comando)
        ElseIf _ConConexion Then
            dts = strConnSQL.SeleccionaDB(strSQL, "InventarioBodega", Conexion)
        Else
            dts = strConnSQL.SeleccionaDB(strSQL, "InventarioBodega")

        End If

        _Err = strConnSQL.Err
        _ErrorStr = strConnSQL.ErrorStr

        Return (dts)
    End Function

    ''' <summary>
    ''' Lists InventarioBodega rows with their names, optionally limited to one company, and ordered
    ''' only by CampoOrdena and TipoOrdena.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim strConnSQL As Object
        Dim strSQL As String
        Dim dts As DataSet

        strConnSQL = TipoDB("strConnSQL")

        strSQL = "SELECT  IB.IDBodega, IB.IDCompania, IB.IDProducto, P.Nombre AS NombreP, IB.IDTipoContenedor, TC.Nombre AS NombreTC, IB.IDEstadoCalidad, EC.Nombre AS NombreEC, "
        strSQL = strSQL & " IB.LoteInterno, IB.CajaXConjunto, IB.UnidadXCaja, IB.Asignado, IB.Inventario"
        strSQL = strSQL & " FROM InventarioBodega AS IB INNER JOIN"
        strSQL = strSQL & " Producto AS P ON IB.IDCompania = P.IDCompania AND IB.IDProducto = P.IDProducto INNER JOIN"
        strSQL = strSQL & " TipoContenedor AS TC ON IB.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN"
        strSQL = strSQL & " EstadoCalidad AS EC ON IB.IDEstadoCalidad = EC.IDEstadoCalidad"
        strSQL = strSQL & " WHERE 1 = 1"
        If IDCompania <> 0 Then
            strSQL = strSQL & " AND IB.IDCompania = " & IDCompania.ToString
        End If
        ' There is no default order here, so the caller sets CampoOrdena and TipoOrdena before
        ' calling. Without them the text ends in ORDER BY with no column, and the database rejects
        ' it.
        strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena

        If _EsTransaccion = True Then
            dts = strConnSQL.SeleccionaDB(strSQL, "InventarioBodega", Comando)
        ElseIf _ConConexion Then
            dts = strConnSQL.SeleccionaDB(strSQL, "InventarioBodega", Conexion)
        Else
            dts = strConnSQL.SeleccionaDB(strSQL, "InventarioBodega")
        End If

        _Err = strConnSQL.Err
        _ErrorStr = strConnSQL.ErrorStr

        Return (dts)
    End Function

    ''' <summary>
    ''' A search in which each key property narrows the result by exact match when it is set, with
    ''' zero or Nothing meaning no filter.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim strConnSQL As Object
        Dim strSQL As String
        Dim dts As DataSet

        strConnSQL = TipoDB("strConnSQL")

        strSQL = "SELECT IB.IDBodega, IB.IDCompania, IB.IDProducto, P.Nombre AS NombreP, IB.IDTipoContenedor, TC.Nombre AS NombreTC, IB.IDEstadoCalidad, EC.Nombre AS NombreEC, "
        strSQL = strSQL & " IB.LoteInterno, IB.CajaXConjunto, IB.UnidadXCaja, IB.Asignado, IB.Inventario"
        strSQL = strSQL & " FROM InventarioBodega AS IB INNER JOIN"
        strSQL = strSQL & " Producto AS P ON IB.IDCompania = P.IDCompania AND IB.IDProducto = P.IDProducto INNER JOIN"
        strSQL = strSQL & " TipoContenedor AS TC ON IB.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN"
        strSQL = strSQL & " EstadoCalidad AS EC ON IB.IDEstadoCalidad = EC.IDEstadoCalidad"
        strSQL = strSQL & " WHERE 1 = 1"
        If IDBodega <> 0 Then
            strSQL = strSQL & " AND IB.IDBodega = " & IDBodega.ToString
        End If
        If IDCompania <> 0 Then
            strSQL = strSQL & " AND IB.IDCompania = " & IDCompania.ToString
        End If
        ' IDProducto is an exact match here, not a prefix as in the reports.
        If IDProducto <> Nothing Then
            strSQL = strSQL & " AND IB.IDProducto = '" & SqlTexto(IDProducto) & "'"
        End If
        If IDTipoContenedor <> 0 Then
            strSQL = strSQL & " AND IB.IDTipoContenedor = " & IDTipoContenedor.ToString
        End If
        If IDEstadoCalidad <> Nothing Then
            strSQL = strSQL & " AND IB.IDEstadoCalidad = '" & SqlTexto(IDEstadoCalidad) & "'"
        End If
        If LoteInterno <> Nothing Then
            strSQL = strSQL & " AND LoteInterno = '" & SqlTexto(LoteInterno) & "'"
        End If
        If CajaXConjunto <> 0 Then
            strSQL = strSQL & " AND CajaXConjunto = " & CajaXConjunto.ToString
        End If
        If UnidadXCaja <> 0 Then
            strSQL = strSQL & " AND UnidadXCaja = " & UnidadXCaja.ToString
        End If
        ' The key order is used unless both ordering fields are set.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL = strSQL & " ORDER BY IB.IDBodega, IB.IDCompania, IB.IDProducto, IB.IDTipoContenedor, IB.IDEstadoCalidad, LoteInterno, CajaXConjunto, UnidadXCaja"
        Else
            strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion = True Then
            dts = strConnSQL.SeleccionaDB(strSQL, "InventarioBodega", Comando)
        ElseIf _ConConexion Then
            dts = strConnSQL.SeleccionaDB(strSQL, "InventarioBodega", Conexion)
        Else
            dts = strConnSQL.SeleccionaDB(strSQL, "InventarioBodega")
        End If

        _Err = strConnSQL.Err
        _ErrorStr = strConnSQL.ErrorStr

        Return (dts)
    End Function

    ''' <summary>
    ''' Returns raw InventarioBodega rows that have available quantity, each set key property
    ''' narrowing by exact match. Conexion is not consulted.
    ''' </summary>
    Private Function _DetalleDisponibleGeneral() As DataSet
        Dim strConnSQL As Object
        Dim strSQL As String
        Dim dts As DataSet

        strConnSQL = TipoDB("strConnSQL")

        strSQL = "SELECT IDBodega, IDCompania, IDProducto, IDTipoContenedor,"
        strSQL = strSQL & " IDEstadoCalidad, LoteInterno, CajaXConjunto, UnidadXCaja, Asignado, Inventario"
        strSQL = strSQL & " FROM InventarioBodega"
        strSQL = strSQL & " WHERE 1 = 1"
        ' Available means the stored quantity is above the assigned quantity: 10 and 3 pass, 5 and
        ' 5 do not.
        strSQL = strSQL & " AND Inventario > Asignado"
        If IDBodega <> 0 Then
            strSQL = strSQL & " AND IDBodega = " & IDBodega.ToString
        End If
        If IDCompania <> 0 Then
            strSQL = strSQL & " AND IDCompania = " & IDCompania.ToString
        End If
        If IDProducto <> Nothing Then
            strSQL = strSQL & " AND IDProducto = '" & SqlTexto(IDProducto) & "'"
        End If
        If IDTipoContenedor <> 0 Then
            strSQL = strSQL & " AND IDTipoContenedor = " & IDTipoContenedor.ToString
        End If
        If IDEstadoCalidad <> Nothing Then
            strSQL = strSQL & " AND IDEstadoCalidad = '" & SqlTexto(IDEstadoCalidad) & "'"
        End If
        If LoteInterno <> Nothing Then
            strSQL = strSQL & " AND LoteInterno = '" & SqlTexto(LoteInterno) & "'"
        End If
        If UnidadXCaja <> 0 Then
            strSQL = strSQL & " AND UnidadXCaja = " & UnidadXCaja.ToString
        End If
        If CajaXConjunto <> 0 Then
            strSQL = strSQL & " AND CajaXConjunto = " & CajaXConjunto.ToString
        End If
        ' Lots come out in ascending order within each product, container and quality state, the
        ' opposite of _DetalleAsignadoGeneral.
        strSQL = strSQL & " ORDER BY IDBodega, IDCompania, IDProducto, IDTipoContenedor,"
        strSQL = strSQL & " IDEstadoCalidad, LoteInterno ASC, CajaXConjunto, UnidadXCaja"

        If _EsTransaccion = True Then
            dts = strConnSQL.SeleccionaDB(strSQL, "InventarioBodega", Comando)
        Else
            dts = strConnSQL.SeleccionaDB(strSQL, "InventarioBodega")
        End If

        _Err = strConnSQL.Err
        _ErrorStr = strConnSQL.ErrorStr

        Return (dts)
    End Function

    ''' <summary>
    ''' Returns SUM(Inventario) minus SUM(Asignado) over the InventarioBodega rows selected by the
    ''' key properties that are set. Properties at zero or Nothing add no filter, so with none set
    ''' the figure covers the whole table.
    ''' </summary>
    Private Function _DisponibleGeneral() As Double
        Dim strConnSQL As Object
        Dim strSQL As String
        Dim dts As DataSet
        Dim dtb As DataTable
        Dim ndDisponible As Double = 0


        strConnSQL = TipoDB("strConnSQL")

        ' Rows holding 10/3 and 4/4 give 14 minus 7, which is 7.
        strSQL = "SELECT SUM(Inventario)-SUM(Asignado) as Disponible"
        strSQL = strSQL & " FROM InventarioBodega"
        strSQL = strSQL & " WHERE 1 = 1"
        If IDBodega <> 0 Then
            strSQL = strSQL & " AND IDBodega = " & IDBodega.ToString
        End If
        If IDCompania <> 0 Then
            strSQL = strSQL & " AND IDCompania = " & IDCompania.ToString
        End If
        If IDProducto <> Nothing Then
            strSQL = strSQL & " AND IDProducto = '" & SqlTexto(IDProducto) & "'"
        End If
        If IDTipoContenedor <> 0 Then
            strSQL = strSQL & " AND IDTipoContenedor = " & IDTipoContenedor.ToString
        End If
        If IDEstadoCalidad <> Nothing Then
            strSQL = strSQL & " AND IDEstadoCalidad = '" & SqlTexto(IDEstadoCalidad) & "'"
        End If
        If LoteInterno <> Nothing Then
            strSQL = strSQL & " AND LoteInterno = '" & SqlTexto(LoteInterno) & "'"
        End If
        If UnidadXCaja <> 0 Then
            strSQL = strSQL & " AND UnidadXCaja = " & UnidadXCaja.ToString
        End If
        If CajaXConjunto <> 0 Then
            strSQL = strSQL & " AND CajaXConjunto = " & CajaXConjunto.ToString
        End If

        ' Uses Comando when assigned and the default path otherwise. Conexion is not consulted.
        If _EsTransaccion = True Then
            dts = strConnSQL.SeleccionaDB(strSQL, "InventarioBodega", Comando)
        Else
            dts = strConnSQL.SeleccionaDB(strSQL, "InventarioBodega")
        End If

        ' Err is read but not copied into _Err here, so a failed query simply leaves the result at
        ' 0.
        If Not strConnSQL.err Then
            dtb = dts.Tables(0)
            If dtb.Rows.Count() > 0 Then
                ' With no matching rows, SUM yields NULL. IIf then returns Nothing, which becomes
                ' 0 when stored in the Double.
                ndDisponible = IIf(dtb.Rows(0).IsNull("Disponible"), Nothing, dtb.Rows(0)("Disponible"))
            End If
        End If

        If dts IsNot Nothing Then
            dts.Dispose()
            dts = Nothing
        End If
        ' dtb stays Nothing when the query failed, so this check skips the dispose.
        If dtb IsNot Nothing Then
            dtb.Dispose()
            dtb = Nothing
        End If

        Return (ndDisponible)


    End Function

    ''' <summary>
    ''' Same filtering as _DisponibleGeneral, but returns SUM(Inventario) alone.
    ''' </summary>
    Private Function _InventarioGeneral() As Double
        Dim strConnSQL As Object
        Dim strSQL As String
        Dim dts As DataSet
        Dim dtb As DataTable
        Dim ndInventario As Double = 0


        strConnSQL = TipoDB("strConnSQL")

        ' An example: rows holding 10 and 4 give 14.
        strSQL = "SELECT SUM(Inventario)Inventario"
        strSQL = strSQL & " FROM InventarioBodega"
        strSQL = strSQL & " WHERE 1 = 1"
        If IDBodega <> 0 Then
            strSQL = strSQL & " AND IDBodega = " & IDBodega.ToString
        End If
        If IDCompania <> 0 Then
            strSQL = strSQL & " AND IDCompania = " & IDCompania.ToString
        End If
        If IDProducto <> Nothing Then
            strSQL = strSQL & " AND IDProducto = '" & SqlTexto(IDProducto) & "'"
        End If
        If IDTipoContenedor <> 0 Then
            strSQL = strSQL & " AND IDTipoContenedor = " & IDTipoContenedor.ToString
        End If
        If IDEstadoCalidad <> Nothing Then
            strSQL = strSQL & " AND IDEstadoCalidad = '" & SqlTexto(IDEstadoCalidad) & "'"
        End If
        If LoteInterno <> Nothing Then
            strSQL = strSQL & " AND LoteInterno = '" & SqlTexto(LoteInterno) & "'"
        End If
        If UnidadXCaja <> 0 Then
            strSQL = strSQL & " AND UnidadXCaja = " & UnidadXCaja.ToString
        End If
        If CajaXConjunto <> 0 Then
            strSQL = strSQL & " AND CajaXConjunto = " & CajaXConjunto.ToString
        End If

        If _EsTransaccion = True Then
            dts = strConnSQL.SeleccionaDB(strSQL, "InventarioBodega", Comando)
        Else
            dts = strConnSQL.SeleccionaDB(strSQL, "InventarioBodega")
        End If

        If Not strConnSQL.err Then
            dtb = dts.Tables(0)
            If dtb.Rows.Count() > 0 Then
                ' A NULL sum, which occurs when no row matches, maps directly to 0.
                ndInventario = IIf(dtb.Rows(0).IsNull("Inventario"), 0, dtb.Rows(0)("Inventario"))
            End If
        End If

        If dts IsNot Nothing Then
            dts.Dispose()
            dts = Nothing
        End If
        If dtb IsNot Nothing Then
            dtb.Dispose()
            dtb = Nothing
        End If

        Return (ndInventario)


    End Function

    ''' <summary>
    ''' Same filtering again, returning SUM(Asignado).
    ''' </summary>
    Private Function _AsignadoGeneral() As Double
        Dim strConnSQL As Object
        Dim strSQL As String
        Dim dts As DataSet
        Dim dtb As DataTable
        Dim ndAsignado As Double = 0

        strConnSQL = TipoDB("strConnSQL")

        ' Rows with 3 and 4 assigned give 7.
        strSQL = "SELECT SUM(Asignado) as Asignado"
        strSQL = strSQL & " FROM InventarioBodega"
        strSQL = strSQL & " WHERE 1 = 1"
        If IDBodega <> 0 Then
            strSQL = strSQL & " AND IDBodega = " & IDBodega.ToString
        End If
        If IDCompania <> 0 Then
            strSQL = strSQL & " AND IDCompania = " & IDCompania.ToString
        End If
        If IDProducto <> Nothing Then
            strSQL = strSQL & " AND IDProducto = '" & SqlTexto(IDProducto) & "'"
        End If
        If IDTipoContenedor <> 0 Then
            strSQL = strSQL & " AND IDTipoContenedor = " & IDTipoContenedor.ToString
        End If
        If IDEstadoCalidad <> Nothing Then
            strSQL = strSQL & " AND IDEstadoCalidad = '" & SqlTexto(IDEstadoCalidad) & "'"
        End If
        If LoteInterno <> Nothing Then
            strSQL = strSQL & " AND LoteInterno = '" & SqlTexto(LoteInterno) & "'"
        End If
        If UnidadXCaja <> 0 Then
            strSQL = strSQL & " AND UnidadXCaja = " & UnidadXCaja.ToString
        End If
        If CajaXConjunto <> 0 Then
            strSQL = strSQL & " AND CajaXConjunto = " & CajaXConjunto.ToString
        End If


        If _EsTransaccion = True Then
            dts = strConnSQL.SeleccionaDB(strSQL, "InventarioBodega", Comando)
        Else
            dts = strConnSQL.SeleccionaDB(strSQL, "InventarioBodega")
        End If

        If Not strConnSQL.err Then
            dtb = dts.Tables(0)
            If dtb.Rows.Count() > 0 Then
                ' NULL becomes Nothing and then 0 when assigned to the Double.
                ndAsignado = IIf(dtb.Rows(0).IsNull("Asignado"), Nothing, dtb.Rows(0)("Asignado"))
            End If
        End If

        If dts IsNot Nothing Then
            dts.Dispose()
            dts = Nothing
        End If
        If dtb IsNot Nothing Then
            dtb.Dispose()
            dtb = Nothing
        End If

        Return (ndAsignado)


    End Function

    ''' <summary>
    ''' Loads the first row matching the full key into the properties, so Asignado and Inventario
    ''' reflect the stored record. If no row matches, _Err becomes True and _ErrorStr lists the key
    ''' values that were searched.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim dts As DataSet
        Dim dtb As DataTable

        ' All key properties must be set first, because _SeleccionaLlave matches them exactly.
        dts = _SeleccionaLlave()
        ' On a query error, _Err is already True from _SeleccionaLlave and the properties stay
        ' unchanged.
        If _Err = False Then
            dtb = dts.Tables(0)
            If dtb.Rows.Count() > 0 Then
                ' Key values are written back from the row, so they take their stored form through
                ' the property setters.
                IDBodega = dtb.Rows(0)("IDBodega")
                IDCompania = dtb.Rows(0)("IDCompania")
                IDProducto = dtb.Rows(0)("IDProducto")
                IDTipoContenedor = dtb.Rows(0)("IDTipoContenedor")
                IDEstadoCalidad = dtb.Rows(0)("IDEstadoCalidad")
                LoteInterno = dtb.Rows(0)("LoteInterno")
                CajaXConjunto = dtb.Rows(0)("CajaXConjunto")
                UnidadXCaja = dtb.Rows(0)("UnidadXCaja")
                ' The quantities pass through the rounding setters.
                Asignado = dtb.Rows(0)("Asignado")
                Inventario = dtb.Rows(0)("Inventario")
            Else
                ' A missing row is reported as an error rather than returned as empty data.
                _Err = True
                _ErrorStr = "Falta información en la entidad InventarioBodega para " _
                            & "el IDBodega " & IDBodega.ToString & " IDCompania " & IDCompania.ToString _
                            & " IDProducto " & IDProducto _
                            & " IDTipoContenedor " & IDTipoContenedor.ToString _
                            & " IDEstadoCalidad " & IDEstadoCalidad _
                            & " LoteInterno " & LoteInterno _
                            & " CajaXConjunto " & CajaXConjunto.ToString _
                            & " UnidadXCaja " & UnidadXCaja.ToString

            End If
        End If

        ' Both objects are disposed whether or not a row was found. dtb is Nothing if the query
        ' failed.
        If dts IsNot Nothing Then
            dts.Dispose()
            dts = Nothing
        End If
        If dtb IsNot Nothing Then
            dtb.Dispose()
            dtb = Nothing
        End If

    End Sub

    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String

    End Function

    ''' <summary>
    ''' Clears the key, the quantities and the error state. Report filters, flags, dates, ordering
    ''' fields, Comando, Conexion, _EsTransaccion and _ConConexion keep their values.
    ''' </summary>
    Private Sub _Reinicia()
        IDBodega = 0
        IDCompania = 0
        ' Text keys become Nothing and numeric ones zero, which the optional filters read as not
        ' set.
        IDProducto = Nothing
        IDTipoContenedor = 0
        IDEstadoCalidad = Nothing
        LoteInterno = Nothing
        CajaXConjunto = 0
        UnidadXCaja = 0
        Asignado = 0
        Inventario = 0

        _Err = False
        _ErrorStr = Nothing
    End Sub

    ''' <summary>
    ''' Returns the COUNT(*) text for the chosen OpcionCuenta, each option matching fewer key
    ''' columns than the one before.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As InventarioBodega_Class.OpcionCuenta, ByVal cadOuter As String) As String
        Dim strSQL As String

        Select Case OpcionCuenta
            Case InventarioBodega_Class.OpcionCuenta.CuentaPorLlave
                ' A count of 0 means no row has this exact eight-column key. LoteInterno must hold
                ' a value, because ToString is called on it.
                strSQL = "SELECT Count(*) AS nRegistros"
                strSQL = strSQL & " FROM InventarioBodega"
                strSQL = strSQL & " WHERE IDBodega = " & IDBodega.ToString
                strSQL = strSQL & " AND IDCompania = " & IDCompania.ToString
                strSQL = strSQL & " AND IDProducto = '" & SqlTexto(IDProducto) & "'"
                strSQL = strSQL & " AND IDTipoContenedor = " & IDTipoContenedor.ToString
                strSQL = strSQL & " AND IDEstadoCalidad = '" & SqlTexto(IDEstadoCalidad) & "'"
                strSQL = strSQL & " AND LoteInterno = '" & SqlTexto(LoteInterno.ToString) & "'"
                strSQL = strSQL & " AND CajaXConjunto = " & CajaXConjunto.ToString
                strSQL = strSQL & " AND UnidadXCaja = " & UnidadXCaja.ToString

            ' Counts one product's rows in one bodega and company across all containers, states,
            ' lots and pack sizes.
            Case InventarioBodega_Class.OpcionCuenta.CuentaPorProducto
                strSQL = "SELECT Count(*) AS nRegistros"
                strSQL = strSQL & " FROM InventarioBodega"
                strSQL = strSQL & " WHERE IDBodega = " & IDBodega.ToString
                strSQL = strSQL & " AND IDCompania = " & IDCompania.ToString
                strSQL = strSQL & " AND IDProducto = '" & SqlTexto(IDProducto) & "'"

            ' Counts every row of the bodega, across all companies.
            Case InventarioBodega_Class.OpcionCuenta.CuentaPorBodega
                strSQL = "SELECT Count(*) AS nRegistros"
                strSQL = strSQL & " FROM InventarioBodega"
                strSQL = strSQL & " WHERE IDBodega = " & IDBodega.ToString
        End Select
        ' Any other option value returns Nothing.
        Return (strSQL)

    End Function

    ''' <summary>
    ''' Runs the count and returns nRegistros. COUNT(*) yields a single row, so the result is 0 when
    ''' nothing matches.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As InventarioBodega_Class.OpcionCuenta) As Double
        Dim cadOuter As String
        Dim strConnSQL As Object
        Dim dts As DataSet
        Dim dtb As DataTable
        ' The count is held as an Integer and widened to Double on return.
        Dim nCuenta As Integer = 0
        Dim strSQL As String

        strConnSQL = TipoDB("strConnSQL")
        cadOuter = CadenaOuter()
        ' strSQL is Nothing before this line, so the result is just the count text.
        strSQL = strSQL & _CreaCuentaCondicion(OpcionCuenta, cadOuter)

        ' Comando first, then Conexion, then the default path.
        If _EsTransaccion = True Then
            dts = strConnSQL.SeleccionaDB(strSQL, "InventarioBodega", Comando)
        ElseIf _ConConexion Then
            dts = strConnSQL.SeleccionaDB(strSQL, "InventarioBodega", Conexion)

        Else
            dts = strConnSQL.SeleccionaDB(strSQL, "InventarioBodega")
        End If

        ' Copied before the result is read, so callers see any error from this count.
        _Err = strConnSQL.Err
        _ErrorStr = strConnSQL.ErrorStr

        If Not strConnSQL.err Then
            dtb = dts.Tables(0)
            If dtb.Rows.Count() > 0 Then
                nCuenta = IIf(dtb.Rows(0).IsNull("nRegistros"), Nothing, dtb.Rows(0)("nRegistros"))
            End If
        Else
            _Err = strConnSQL.Err
            _ErrorStr = strConnSQL.ErrorStr
        End If

        If dts IsNot Nothing Then
            dts.Dispose()
            dts = Nothing
        End If

        If dtb IsNot Nothing Then
            dtb.Dispose()
            dtb = Nothing
        End If

        ' Returned as the Double result of CuentaPorCondicion.
        Return (nCuenta)
    End Function

    ''' <summary>
    ''' Returns raw rows that have assigned quantity, each set key property narrowing by exact
    ''' match.
    ''' </summary>
    Private Function _DetalleAsignadoGeneral() As DataSet
        Dim strConnSQL As Object
        Dim strSQL As String
        Dim dts As DataSet

        strConnSQL = TipoDB("strConnSQL")

        strSQL = "SELECT IDBodega, IDCompania, IDProducto, IDTipoContenedor,"
        strSQL = strSQL & " IDEstadoCalidad, LoteInterno, CajaXConjunto, UnidadXCaja, Asignado, Inventario"
        strSQL = strSQL & " FROM InventarioBodega"
        ' The WHERE clause starts with Asignado > 0, so each filter appends directly with AND.
        strSQL = strSQL & " WHERE Asignado > 0"
        If IDBodega <> 0 Then
            strSQL = strSQL & " AND IDBodega = " & IDBodega.ToString
        End If
        If IDCompania <> 0 Then
            strSQL = strSQL & " AND IDCompania = " & IDCompania.ToString
        End If
        If IDProducto <> Nothing Then
            strSQL = strSQL & " AND IDProducto = '" & SqlTexto(IDProducto) & "'"
        End If
        If IDTipoContenedor <> 0 Then
            strSQL = strSQL & " AND IDTipoContenedor = " & IDTipoContenedor.ToString
        End If
        If IDEstadoCalidad <> Nothing Then
            strSQL = strSQL & " AND IDEstadoCalidad = '" & SqlTexto(IDEstadoCalidad) & "'"
        End If
        If LoteInterno <> Nothing Then
            strSQL = strSQL & " AND LoteInterno = '" & SqlTexto(LoteInterno) & "'"
        End If
        If UnidadXCaja <> 0 Then
            strSQL = strSQL & " AND UnidadXCaja = " & UnidadXCaja.ToString
        End If
        If CajaXConjunto <> 0 Then
            strSQL = strSQL & " AND CajaXConjunto = " & CajaXConjunto.ToString
        End If

        ' LoteInterno descends, the reverse of _DetalleDisponibleGeneral, so a caller walking the
        ' rows meets the highest lot first.
        strSQL = strSQL & " ORDER BY IDBodega, IDCompania, IDProducto, IDTipoContenedor,"
        strSQL = strSQL & " IDEstadoCalidad, LoteInterno DESC, CajaXConjunto, UnidadXCaja"

        If _EsTransaccion = True Then
            dts = strConnSQL.SeleccionaDB(strSQL, "InventarioBodega", Comando)
        Else
            dts = strConnSQL.SeleccionaDB(strSQL, "InventarioBodega")
        End If

        _Err = strConnSQL.Err
        _ErrorStr = strConnSQL.ErrorStr

        Return (dts)
    End Function

    ''' <summary>
    ''' Copies InventarioBodega rows into HistInventarioBodega in a single INSERT ... SELECT,
    ''' stamping all of them with one FechaHora.
    ''' </summary>
    Private Sub _CopiaAHistorico()
        Dim strConnSQL As Object
        Dim strSQL As String
        ' Captured once, so every copied row carries the same timestamp.
        Dim dFechaHora As Date = Date.Now

        strConnSQL = TipoDB("strConnSQL")

        strSQL = "INSERT INTO HistInventarioBodega (IDBodega, IDCompania, IDProducto, IDTipoContenedor, IDEstadoCalidad,"
        strSQL = strSQL & " LoteInterno, CajaXConjunto, UnidadXCaja, FechaHora, Asignado, Inventario)"

        strSQL = strSQL & " SELECT IDBodega, IDCompania, IDProducto, IDTipoContenedor, IDEstadoCalidad,"
        ' The timestamp is embedded in the SELECT list as text produced by ConvierteFechaHora.
        strSQL = strSQL & " LoteInterno, CajaXConjunto, UnidadXCaja," & ConvierteFechaHora(dFechaHora) & ","
        strSQL = strSQL & " Asignado, Inventario"
        strSQL = strSQL & " FROM InventarioBodega"
        ' Only IDBodega narrows the copy. With zero, every bodega and company is copied.
        If IDBodega <> 0 Then
            strSQL = strSQL & " WHERE IDBodega = " & IDBodega.ToString
        End If

        ' Runs on Comando when assigned and otherwise through the default path.
        If _EsTransaccion = True Then
            strConnSQL.EjecutaDB(strSQL, Comando)
        Else
            strConnSQL.EjecutaDB(strSQL)
        End If

        _Err = strConnSQL.Err
        _ErrorStr = strConnSQL.ErrorStr
    End Sub
    ''' <summary>
    ''' All ten column properties should be set before this call, and the error state checked
    ''' afterward.
    ''' </summary>
    Public Sub Agrega()
        _Agrega()
    End Sub

    Public Sub Elimina()
        _Elimina()
    End Sub

    ''' <summary>
    ''' The enum member is widened to Integer for _Modifica.
    ''' </summary>
    Public Sub Modifica(ByVal TipoModificacion As TipoModificacion)
        _Modifica(TipoModificacion)
    End Sub

    ''' <summary>
    ''' Plain listing, optionally limited by IDCompania.
    ''' </summary>
    Public Function Selecciona() As DataSet
        Return (_Selecciona())
    End Function

    ''' <summary>
    ''' Runs the query chosen by OpcionConsulta; set the filters that query reads first.
    ''' </summary>
    Public Function Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Return (_Selecciona(OpcionConsulta))
    End Function

    ''' <summary>
    ''' Exact key lookup that does not load values into the properties; SeleccionaProceso does that.
    ''' </summary>
    Public Function SeleccionaLlave() As DataSet
        Return (_SeleccionaLlave())
    End Function

    Public Function SeleccionaBusca() As DataSet
        Return (_SeleccionaBusca())
    End Function

    ''' <summary>
    ''' Search with every set key property as an exact filter.
    ''' </summary>
    Public Function SeleccionaBuscaGeneral() As DataSet
        Return (_SeleccionaBuscaGeneral())
    End Function

    ''' <summary>
    ''' Rows with available quantity, lots in ascending order.
    ''' </summary>
    Public Function DetalleDisponibleGeneral() As DataSet
        Return (_DetalleDisponibleGeneral())
    End Function

    ''' <summary>
    ''' Returns 0 both when the filters match nothing and when the query fails.
    ''' </summary>
    Public Function DisponibleGeneral() As Double
        Return (_DisponibleGeneral)
    End Function

    ''' <summary>
    ''' Sum of Inventario for the filters that are set.
    ''' </summary>
    Public Function InventarioGeneral() As Double
        Return (_InventarioGeneral)
    End Function

    ''' <summary>
    ''' Sum of Asignado for the filters that are set.
    ''' </summary>
    Public Function AsignadoGeneral() As Double
        Return (_AsignadoGeneral)
    End Function

    ''' <summary>
    ''' Loads the stored record for the current key into the properties.
    ''' </summary>
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDDocumentoIngreso", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return (_ComboSeleccion(Seleccion))
    End Function

    ''' <summary>
    ''' Clears only the key, the quantities and the error state.
    ''' </summary>
    Public Sub Reinicia()
        _Reinicia()
    End Sub

    ''' <summary>
    ''' Count for the chosen scope, returned as a Double.
    ''' </summary>
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As InventarioBodega_Class.OpcionCuenta) As Double
        Return (_CuentaPorCondicion(OpcionCuenta))
    End Function

    ''' <summary>
    ''' Rows with assigned quantity, lots in descending order.
    ''' </summary>
    Public Function DetalleAsignadoGeneral() As DataSet
        Return (_DetalleAsignadoGeneral())
    End Function

    ''' <summary>
    ''' Snapshot into HistInventarioBodega, limited to one bodega when IDBodega is set.
    ''' </summary>
    Public Sub CopiaAHistorico()
        _CopiaAHistorico()
    End Sub
End Class
