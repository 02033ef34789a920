' Builds SQL text over the RegistroSurtido table for packing, label, dock and shipment lookups,
' and either runs it or returns it for another member to run. The methods that run it create a
' DBTools object with General_Module.TipoDB, pass Comando when _EsTransaccion is set so the read
' joins the caller's transaction, and then copy Err and ErrorStr into the instance. The string
' builders take their filters from instance properties such as IDBodega, IDCompania,
' EtiquetaMaestra and IDUsuario, so those properties must be set before the string is built. Most
' counting builders alias their single result column as nRegistros.
Imports System.Data.SqlClient 
Imports GlobalExceptionHandler


Partial Public Class RegistroSurtido_Class
    Inherits EntidadGenerica_Class



#Region " Métodos "

#Region " Comandos de Base de Datos "

    ''' <summary>
    ''' EtiquetasMaestras goes straight into two IN lists, so the caller passes an already quoted,
    ''' comma-separated list such as 'A','B'. An empty string would give IN (), which is not valid
    ''' SQL. Only the IDConjunto and IDTC columns reach the DataSet table "EmpaqueMultiple".
    ''' </summary>
    Private Function _SeleccionaMultipleEmpaqueConjuntos(ByVal EtiquetasMaestras As String, ByVal IDDestino As String) As DataSet
        Dim DBTools As Object, strSQL As String
        Dim DS As DataSet
        DBTools = General_Module.TipoDB("strConnSQL")

        ' The outer select groups on IDConjunto and IDTC, so each set and container pair appears
        ' once, even when a row matches both halves of the union. The two quantity columns are
        ' carried in the derived table but not returned. A NULL container type is shown as 0.
        strSQL = "select IDConjunto,isnull(IDTC,0) 'IDTC' from (" & vbCrLf
        strSQL = strSQL & " SELECT RS.IDConjunto,RS.IDproducto,P.Nombre Producto,RS.IDTipoContenedor IDTC,TC.Nombre TipoContenedor,RS.CantidadSurtida,0 CantidadEmpacada" & vbCrLf
        strSQL = strSQL & " FROM RegistroSurtido AS RS(NOLOCK)" & vbCrLf
        strSQL = strSQL & "  INNER JOIN Producto AS P(NOLOCK)ON RS.IDCompania=P.IDCompania AND RS.IDProducto=P.IDProducto" & vbCrLf
        strSQL = strSQL & "  left join TipoContenedor TC on RS.IDTipoContenedor = TC.IDTipoContenedor" & vbCrLf
        strSQL = strSQL & "  inner join DocumentoSalida DS on RS.IDDocumentoSalida = DS.IDDocumentoSalida and RS.IDCompania=DS.IDCompania and RS.IDBodega=DS.IDBodega" & vbCrLf
        strSQL = strSQL & "  inner join Destino D on DS.IDDestino = D.IDDestino" & vbCrLf
        strSQL = strSQL & " WHERE 1 = 1 AND RS.IDEstadoRegistroSurtido in (2,3)" & vbCrLf
        ' The first half matches a row by either its master label or its package label. The second
        ' half, after the union, matches by package label only.
        strSQL = strSQL & " AND (RS.etiquetamaestra in (" & EtiquetasMaestras & ") or RS.etiquetaempaque in (" & EtiquetasMaestras & "))" & vbCrLf
        strSQL = strSQL & " and D.IDDestino = '" & _TextoSQL(IDDestino) & "'" & vbCrLf
        strSQL = strSQL & " union all" & vbCrLf
        strSQL = strSQL & " SELECT RS.IDConjunto,RS.IDproducto,P.Nombre Producto,RS.IDTipoContenedor IDTC,TC.Nombre TipoContenedor,0 'CantidadSurtida',RS.CantidadSurtida 'CAntidadEmpcada'" & vbCrLf
        strSQL = strSQL & " FROM RegistroSurtido AS RS(NOLOCK)" & vbCrLf
        strSQL = strSQL & "  INNER JOIN Producto AS P(NOLOCK)ON RS.IDCompania=P.IDCompania AND RS.IDProducto=P.IDProducto" & vbCrLf
        strSQL = strSQL & "  left join TipoContenedor TC on RS.IDTipoContenedor = TC.IDTipoContenedor" & vbCrLf
        strSQL = strSQL & "  inner join DocumentoSalida DS on RS.IDDocumentoSalida = DS.IDDocumentoSalida and RS.IDCompania=DS.IDCompania and RS.IDBodega=DS.IDBodega" & vbCrLf
        strSQL = strSQL & "  inner join Destino D on DS.IDDestino = D.IDDestino" & vbCrLf
        strSQL = strSQL & " WHERE 1 = 1 AND RS.IDEstadoRegistroSurtido in (2,3)" & vbCrLf
        strSQL = strSQL & " AND RS.etiquetaempaque in (" & EtiquetasMaestras & ")" & vbCrLf
        strSQL = strSQL & " and D.IDDestino = '" & _TextoSQL(IDDestino) & "'" & vbCrLf
        ' Example: set X has one row found by master label and another found by package label,
        ' both with container type 3; grouping returns the single row (X, 3).
        strSQL = strSQL & " ) TablaEmpaque Group by IDConjunto,IDTC" & vbCrLf

        ' Comando is passed only in transaction mode; otherwise SeleccionaDB runs the read on its
        ' own connection.
        If _EsTransaccion Then
            DS = DBTools.SeleccionaDB(strSQL, "EmpaqueMultiple", Me.Comando)
        Else
            DS = DBTools.SeleccionaDB(strSQL, "EmpaqueMultiple")
        End If

        ' Callers read Err and ErrorStr after the call, because the DataSet alone does not show
        ' that the query failed.
        Me._Err = DBTools.Err
        Me._ErrorStr = DBTools.ErrorStr

        Return DS
    End Function

    ''' <summary>
    ''' Returns the SQL text rather than a result; the caller runs it. The query gives one number:
    ''' the quantity picked in state 2 for one product across the given master labels. ISNULL makes
    ''' it 0 when nothing matches.
    ''' </summary>
    Public Function ValidaProductoEmpaque(ByVal EtiquetasMaestras As String, ByVal TipoAgrupacion As String, ByVal IDDestino As String, ByVal IDProducto As String) As String
        Dim strSQL As String

        strSQL += " SELECT ISNULL(sum(RS.CantidadSurtida),0)" & vbCrLf
        strSQL += " FROM RegistroSurtido AS RS(NOLOCK)" & vbCrLf
        strSQL += "  INNER JOIN Producto AS P(NOLOCK)ON RS.IDCompania=P.IDCompania AND RS.IDProducto=P.IDProducto" & vbCrLf
        ' The inner joins to Conjunto and TipoContenedor leave out any row whose set or its
        ' container type is missing.
        strSQL += "  inner JOIN Conjunto AS C(NOLOCK)ON C.IDCompania=RS.IDCompania AND RS.IDConjunto=C.IDConjunto" & vbCrLf
        strSQL += "  inner join TipoContenedor TC on C.IDTipoContenedor = TC.IDTipoContenedor" & vbCrLf
        strSQL += "   inner join DocumentoSalida DS on RS.IDDocumentoSalida = DS.IDDocumentoSalida and RS.IDCompania=DS.IDCompania and RS.IDBodega=DS.IDBodega" & vbCrLf
        strSQL += "   inner join Destino D on DS.IDDestino = D.IDDestino" & vbCrLf
        strSQL += " WHERE 1 = 1 AND RS.IDEstadoRegistroSurtido in (2)" & vbCrLf
        strSQL += " AND RS.etiquetamaestra in (" & EtiquetasMaestras & ")" & vbCrLf

        ' When TipoAgrupacion is exactly "IDDestino", the value of IDDestino is compared with the
        ' destination. Any other value compares that same value with DocumentoSalida.Observacion
        ' instead.
        If TipoAgrupacion = "IDDestino" Then
            strSQL += " and D.IDDestino = '" & _TextoSQL(IDDestino) & "'" & vbCrLf
        Else
            strSQL += " and DS.Observacion = '" & _TextoSQL(IDDestino) & "'" & vbCrLf
        End If
        ' IDProducto may hold either the product code or its EAN13 barcode; a row matching either
        ' one is counted.
        strSQL += " and (P.IDProducto = '" & _TextoSQL(IDProducto) & "' or P.EAN13 = '" & _TextoSQL(IDProducto) & "')"

        Return strSQL
    End Function

    ''' <summary>
    ''' Returns SQL that lists, per product and container type, the quantity picked and the quantity
    ''' packed, together with the packed percentage, highest percentage first. Like
    ''' ValidaProductoEmpaque, EtiquetasMaestras must be a quoted list and TipoAgrupacion chooses
    ''' between destination and Observacion.
    ''' </summary>
    Private Function _BuscaProductosEmpaque(ByVal EtiquetasMaestras As String, ByVal TipoAgrupacion As String, ByVal IDDestino As String, ByVal IDProducto As String) As String
        Dim strSQL As String

        ' Example: picked 40 and packed 10 gives 10 * 100 / 40 = 25. NULLIF turns a picked sum of
        ' 0 into NULL, so Porcentaje becomes NULL instead of raising a divide-by-zero error.
        strSQL = "select IDProducto,Producto,IDTC,TipoContenedor,sum(CantidadSurtida) Surtida,sum(CantidadEmpacada) Empacada,round((sum(CantidadEmpacada) * 100 / NULLIF(sum(CantidadSurtida),0)),2) 'Porcentaje' from (" & vbCrLf
        strSQL += " SELECT RS.IDproducto,P.Nombre Producto,C.IDTipoContenedor IDTC,TC.Nombre TipoContenedor,RS.CantidadSurtida,0 CantidadEmpacada" & vbCrLf
        strSQL += " FROM RegistroSurtido AS RS(NOLOCK)" & vbCrLf
        strSQL += "  INNER JOIN Producto AS P(NOLOCK)ON RS.IDCompania=P.IDCompania AND RS.IDProducto=P.IDProducto" & vbCrLf
        strSQL += "  inner JOIN Conjunto AS C(NOLOCK)ON C.IDCompania=RS.IDCompania AND RS.IDConjunto=C.IDConjunto" & vbCrLf
        strSQL += "  inner join TipoContenedor TC on C.IDTipoContenedor = TC.IDTipoContenedor" & vbCrLf
        strSQL += "   inner join DocumentoSalida DS on RS.IDDocumentoSalida = DS.IDDocumentoSalida and RS.IDCompania=DS.IDCompania and RS.IDBodega=DS.IDBodega" & vbCrLf
        strSQL += "   inner join Destino D on DS.IDDestino = D.IDDestino" & vbCrLf
        strSQL += " WHERE 1 = 1 AND RS.IDEstadoRegistroSurtido in (2,3)" & vbCrLf
        strSQL += " AND RS.etiquetamaestra in (" & EtiquetasMaestras & ")" & vbCrLf
        If TipoAgrupacion = "IDDestino" Then
            strSQL += " and D.IDDestino = '" & _TextoSQL(IDDestino) & "'" & vbCrLf
        Else
            strSQL += " and DS.Observacion = '" & _TextoSQL(IDDestino) & "'" & vbCrLf
        End If
        strSQL += " and (P.IDProducto = '" & _TextoSQL(IDProducto) & "' or P.EAN13 = '" & _TextoSQL(IDProducto) & "')"
        ' The second half counts the same quantity as packed when the row's package label is in
        ' the list. A row whose master and package labels are both in the list therefore adds to
        ' both sums.
        strSQL += " union all" & vbCrLf
        strSQL += " SELECT RS.IDproducto,P.Nombre Producto,C.IDTipoContenedor IDTC,TC.Nombre TipoContenedor,0 'CantidadSurtida',RS.CantidadSurtida 'CAntidadEmpcada'" & vbCrLf
        strSQL += " FROM RegistroSurtido AS RS(NOLOCK)" & vbCrLf
        strSQL += "   INNER JOIN Producto AS P(NOLOCK)ON RS.IDCompania=P.IDCompania AND RS.IDProducto=P.IDProducto" & vbCrLf
        strSQL += "   inner JOIN Conjunto AS C(NOLOCK)ON C.IDCompania=RS.IDCompania AND RS.IDConjunto=C.IDConjunto" & vbCrLf
        strSQL += "  inner join TipoContenedor TC on C.IDTipoContenedor = TC.IDTipoContenedor" & vbCrLf
        strSQL += "     inner join DocumentoSalida DS on RS.IDDocumentoSalida = DS.IDDocumentoSalida and RS.IDCompania=DS.IDCompania and RS.IDBodega=DS.IDBodega" & vbCrLf
        strSQL += "  inner join Destino D on DS.IDDestino = D.IDDestino" & vbCrLf
        strSQL += " WHERE 1 = 1 AND RS.IDEstadoRegistroSurtido in (2,3)" & vbCrLf
        strSQL += " AND RS.etiquetaempaque in (" & EtiquetasMaestras & ")" & vbCrLf
        If TipoAgrupacion = "IDDestino" Then
            strSQL += " and D.IDDestino = '" & _TextoSQL(IDDestino) & "'" & vbCrLf
        Else
            strSQL += " and DS.Observacion = '" & _TextoSQL(IDDestino) & "'" & vbCrLf
        End If
        strSQL += " and (P.IDProducto = '" & _TextoSQL(IDProducto) & "' or P.EAN13 = '" & _TextoSQL(IDProducto) & "')"
        strSQL += " ) TablaEmpaque Group by IDProducto,Producto,IDTC,TipoContenedor" & vbCrLf
        ' Sorting by Porcentaje descending puts the most completely packed product first, and rows
        ' with a NULL percentage last.
        strSQL += " Order By Porcentaje Desc"

        Return strSQL
    End Function

    ''' <summary>
    ''' Realiza una consulta para capturar distintas Etiquetas Maestras en donde el IDProducto del usuario aparezca
    ''' Registros que regresa el Dataset: (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, 
    ''' FechaHoraSurtido, IDCompania,IDProducto, IDUsuario, IDEquipo, IDEmbarque, IDDetalleEmbarque, 
    ''' IDBodega, IDUbicacionActual, CantidadSurtida, IDEstadoRegistroSurtido, EtiquetaMaestra, 
    ''' EtiquetaEmpaque, Peso, Volumen, IDEstadoCalidad, IDTipoContenedor, IDTipoLote, Lote, 
    ''' UnidadXCaja, CajaXConjunto, AsignaExistencias, SurtidoInterno, IDUbicacionDestino, 
    ''' IDAnden, CantidadCargada, CantidadFaltante, IDConjunto, NumeroPaquete)
    ''' </summary>
    ''' <remarks>
    ''' Se ocupa una transaccion si la propiedad Comando esta instanciada, de lo contrario se crea 
    ''' una nueva conexionINDEPENDIENTE a la Sesion de trabajo
    ''' </remarks>
    Private Function _SeleccionaBuscaPorProducto() As DataSet
        ' Every filter below is applied only when its property holds a non-default value. An empty
        ' string compares equal to Nothing in Visual Basic, so empty filters are skipped as well.
        Dim DBTools As Object, strSQL As String
        Dim DR As DataSet
        DBTools = General_Module.TipoDB("strConnSQL")

        strSQL = "SELECT DISTINCT RS.IDDocumentoSalida,RS.IDDetalleSalida,RS.IDSubDetalleSalida,"
        strSQL += " RS.FechaHoraSurtido,RS.IDCompania,RS.IDProducto,RS.IDUsuario,RS.IDEquipo,"
        strSQL += " RS.IDEmbarque,RS.IDDetalleEmbarque,RS.IDBodega,RS.IDUbicacionActual,"
        strSQL += " RS.CantidadSurtida,RS.IDEstadoRegistroSurtido,RS.EtiquetaMaestra,"
        strSQL += " RS.EtiquetaEmpaque, RS.Peso, RS.Volumen,RS.IDEstadoCalidad,"
        strSQL += " RS.IDTipoContenedor,RS.IDTipoLote,RS.Lote,RS.UnidadXCaja,RS.CajaXConjunto,"
        strSQL += " RS.AsignaExistencias,RS.SurtidoInterno,RS.IDUbicacionDestino,RS.IDAnden,"
        strSQL += " RS.CantidadCargada,RS.CantidadFaltante,RS.IDConjunto,RS.NumeroPaquete,"
        ' PesoSurtido is the product's unit weight times the picked quantity; for example, a
        ' weight of 2.5 and a quantity of 4 give 10.00. A NULL product weight counts as 0.
        strSQL += " P.Nombre NombreProducto,P.EAN13,CAST(ISNULL(P.Peso,0)*RS.CantidadSurtida AS NUMERIC(16,2))PesoSurtido,"
        strSQL += " C.IDUsuario IDUsuarioTrans"
        strSQL += " FROM RegistroSurtido AS RS(NOLOCK)"
        strSQL += "   INNER JOIN Producto AS P(NOLOCK)ON RS.IDCompania=P.IDCompania AND RS.IDProducto=P.IDProducto"
        ' The left join keeps surtido rows that have no matching TransConjunto entry, and
        ' IDUsuarioTrans is NULL for them. DISTINCT removes identical rows if the join finds more
        ' than one match.
        strSQL += "   LEFT JOIN TransConjunto AS C(NOLOCK)ON C.IDCompania=RS.IDCompania AND RS.IDConjunto=C.IDConjunto AND C.IDTipoTransaccion=42"
        strSQL += " WHERE 1 = 1 "

        'Condicion: FILTRO POR PRODUCTO
        If IDProducto <> Nothing Then
            ' An IDProducto of Nothing or "" leaves the search open to every product.
            strSQL &= " AND P.IDProducto = '" & _TextoSQL(IDProducto) & "'"
        End If

        'Condicion: FILTRO POR DOCUMENTO DE SALIDA
        If IDDocumentoSalida <> Nothing Then
            strSQL &= " AND RS.IDDocumentoSalida = '" & _TextoSQL(IDDocumentoSalida) & "'"
        End If

        'Condicion: FILTRO POR ETIQUETA MAESTRA
        '-> Normalmente los llenaria para buscar dentro del rango de etiquetas maestras, 
        '-> mandando la variable "EtiquetaMaestra" cuando es una y "ListaEtiquetaMaestra" cuando son varias
        If EtiquetaMaestra <> Nothing Then
            strSQL &= " AND RS.EtiquetaMaestra = '" & _TextoSQL(EtiquetaMaestra) & "'"
        End If
        If ListaEtiquetaMaestra <> Nothing Then
            ' ListaEtiquetaMaestra is inserted as written, so it must already be a quoted,
            ' comma-separated list.
            strSQL &= " AND RS.EtiquetaMaestra IN (" & ListaEtiquetaMaestra & ")"
        End If

        'Condicion: FILTRO POR ESTADO DEL REGISTRO SURTIDO
        If Not Me.IDEstadoRegistroSurtido = CType(Nothing, Integer) Then
            strSQL &= " AND RS.IDEstadoRegistroSurtido = " & Me.IDEstadoRegistroSurtido.ToString
        End If

        ' A zero product type is treated as unset, so the query is not filtered by product type.
        If Not _IDTipoProducto = CType(Nothing, Integer) Then
            strSQL &= " AND P.IDTipoProducto = " & Me.IDTipoProducto.ToString
        End If


        ' Both CampoOrdena and TipoOrdena must be set for a custom sort; if either one is empty,
        ' the default key order is used.
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            strSQL &= " ORDER BY RS.IDDocumentoSalida,RS.IDDetalleSalida,RS.IDSubDetalleSalida,RS.FechaHoraSurtido"
        Else
            strSQL &= " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
        End If

        ' The result table is named "RegistroSurtido" in both branches; only the connection used
        ' for the read changes.
        If _EsTransaccion Then
            DR = DBTools.SeleccionaDB(strSQL, "RegistroSurtido", Me.Comando)
        Else
            DR = DBTools.SeleccionaDB(strSQL, "RegistroSurtido")
        End If


        Me._Err = DBTools.Err
        Me._ErrorStr = DBTools.ErrorStr

        Return DR
    End Function

    ''' <summary>
    ''' Realiza una consulta de los registros surtidos filtrados por Documento de Salida y Etiqueta Maestra
    ''' Registros que regresa el Dataset: (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, 
    ''' FechaHoraSurtido, IDCompania,IDProducto, IDUsuario, IDEquipo, IDEmbarque, IDDetalleEmbarque, 
    ''' IDBodega, IDUbicacionActual, CantidadSurtida, IDEstadoRegistroSurtido, EtiquetaMaestra, 
    ''' EtiquetaEmpaque, Peso, Volumen, IDEstadoCalidad, IDTipoContenedor, IDTipoLote, Lote, 
    ''' UnidadXCaja, CajaXConjunto, AsignaExistencias, SurtidoInterno, IDUbicacionDestino, 
    ''' IDAnden, CantidadCargada, CantidadFaltante, IDConjunto, NumeroPaquete)
    ''' </summary>
    ''' <remarks>
    ''' Se ocupa una transaccion si la propiedad Comando esta instanciada, de lo contrario se crea 
    ''' una nueva conexion INDEPENDIENTE a la Sesion de trabajo
    ''' </remarks>
    Private Function _SeleccionaBuscaPorDoctoSalida() As DataSet
        ' Builds the same columns, joins and filters as _SeleccionaBuscaPorProducto, without the
        ' IDProducto filter. Results are therefore narrowed only by document, label, state and
        ' product type.
        Dim DBTools As Object, strSQL As String
        Dim DR As DataSet
        DBTools = General_Module.TipoDB("strConnSQL")

        strSQL = "SELECT DISTINCT RS.IDDocumentoSalida,RS.IDDetalleSalida,RS.IDSubDetalleSalida,"
        strSQL += " RS.FechaHoraSurtido,RS.IDCompania,RS.IDProducto,RS.IDUsuario,RS.IDEquipo,"
        strSQL += " RS.IDEmbarque,RS.IDDetalleEmbarque,RS.IDBodega,RS.IDUbicacionActual,"
        strSQL += " RS.CantidadSurtida,RS.IDEstadoRegistroSurtido,RS.EtiquetaMaestra,"
        strSQL += " RS.EtiquetaEmpaque, RS.Peso, RS.Volumen,RS.IDEstadoCalidad,"
        strSQL += " RS.IDTipoContenedor,RS.IDTipoLote,RS.Lote,RS.UnidadXCaja,RS.CajaXConjunto,"
        strSQL += " RS.AsignaExistencias,RS.SurtidoInterno,RS.IDUbicacionDestino,RS.IDAnden,"
        strSQL += " RS.CantidadCargada,RS.CantidadFaltante,RS.IDConjunto,RS.NumeroPaquete,"
        strSQL += " P.Nombre NombreProducto,P.EAN13,CAST(ISNULL(P.Peso,0)*RS.CantidadSurtida AS NUMERIC(16,2))PesoSurtido,"
        strSQL += " C.IDUsuario IDUsuarioTrans"
        strSQL += " FROM RegistroSurtido AS RS(NOLOCK)"
        strSQL += "   INNER JOIN Producto AS P(NOLOCK)ON RS.IDCompania=P.IDCompania AND RS.IDProducto=P.IDProducto"
        strSQL += "   LEFT JOIN TransConjunto AS C(NOLOCK)ON C.IDCompania=RS.IDCompania AND RS.IDConjunto=C.IDConjunto AND C.IDTipoTransaccion=42"
        strSQL += " WHERE 1 = 1 "

        'Condicion: FILTRO POR DOCUMENTO DE SALIDA
        If IDDocumentoSalida <> Nothing Then
            strSQL &= " AND RS.IDDocumentoSalida = '" & _TextoSQL(IDDocumentoSalida) & "'"
        End If

        'Condicion: FILTRO POR ETIQUETA MAESTRA
        '-> Normalmente los llenaria para buscar dentro del rango de etiquetas maestras, 
        '-> mandando la variable "EtiquetaMaestra" cuando es una y "ListaEtiquetaMaestra" cuando son varias
        If EtiquetaMaestra <> Nothing Then
            strSQL &= " AND RS.EtiquetaMaestra = '" & _TextoSQL(EtiquetaMaestra) & "'"
        End If
        If ListaEtiquetaMaestra <> Nothing Then
            strSQL &= " AND RS.EtiquetaMaestra IN (" & ListaEtiquetaMaestra & ")"
        End If

        'Condicion: FILTRO POR ESTADO DEL REGISTRO SURTIDO
        If Not Me.IDEstadoRegistroSurtido = CType(Nothing, Integer) Then
            strSQL &= " AND RS.IDEstadoRegistroSurtido = " & Me.IDEstadoRegistroSurtido.ToString
        End If

        If Not _IDTipoProducto = CType(Nothing, Integer) Then
            strSQL &= " AND P.IDTipoProducto = " & Me.IDTipoProducto.ToString
        End If


        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            strSQL &= " ORDER BY RS.IDDocumentoSalida,RS.IDDetalleSalida,RS.IDSubDetalleSalida,RS.FechaHoraSurtido"
        Else
            strSQL &= " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
        End If

        If _EsTransaccion Then
            DR = DBTools.SeleccionaDB(strSQL, "RegistroSurtido", Me.Comando)
        Else
            DR = DBTools.SeleccionaDB(strSQL, "RegistroSurtido")
        End If


        Me._Err = DBTools.Err
        Me._ErrorStr = DBTools.ErrorStr

        Return DR
    End Function


#End Region


#End Region

#Region " Funciones "

    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
    End Function

    ''' <summary>
    ''' Runs the query chosen by OpcionConsulta through Selecciona and returns 1 if its first table
    ''' has at least one row, or 0 otherwise. A failed query also returns 0.
    ''' </summary>
    Public Function _ExistenRegistros(ByVal OpcionConsulta As TipoConsulta) As Integer
        'Regresa 1 cuando existe el registro, 0 cuando NO existe 
        Dim DR As DataSet, DT As DataTable
        Dim r As Integer = 0

        ' Selecciona sets Err. The table is read only when no error was reported, so a failure
        ' returns 0 instead of reading a missing table.
        DR = Selecciona(OpcionConsulta)

        If Not Err Then
            DT = DR.Tables(0)
            If (DT.Rows.Count > 0) Then
                r = 1
            End If
        End If

        ' Both objects are released here, whatever the result, before the count is returned.
        If Not DR Is Nothing Then
            DR.Dispose()
            DR = Nothing
        End If

        If Not DT Is Nothing Then
            DT.Dispose()
            DT = Nothing
        End If

        Return r
    End Function


    ''' <summary>
    ''' Counts the distinct master labels of this warehouse and company with at least one row in
    ''' state 5 or 6.
    ''' </summary>
    Private Function _CreaCadenaCuentaTarMtrasEsperaDeCarga() As String
        Return "" & _
        "SELECT COUNT(DISTINCT EtiquetaMaestra) AS nRegistros FROM RegistroSurtido " & _
        " WHERE IDBodega = " & Me.IDBodega.ToString & _
        " AND IDCompania = " & Me.IDCompania.ToString & _
        " AND IDEstadoRegistroSurtido IN (5,6) "
    End Function

    ''' <summary>
    ''' Counts the labels in state 7 that have no row still in state 5 or 6. Example: if label A has
    ''' rows in states 7 and 6 and label B has rows only in state 7, the result is 1.
    ''' </summary>
    Private Function _CreaCadenaCuentaTarMtrasCargadas() As String
        Return "" & _
        "SELECT COUNT(Distinct EtiquetaMaestra) AS nRegistros FROM RegistroSurtido " & _
        " WHERE IDBodega = " & Me.IDBodega.ToString & _
        " AND IDCompania = " & Me.IDCompania.ToString & _
        " AND IDEstadoRegistroSurtido = 7" & _
        " AND EtiquetaMaestra  NOT IN " & _
        " (SELECT DISTINCT EtiquetaMaestra FROM RegistroSurtido " & _
        " WHERE IDBodega = " & Me.IDBodega.ToString & _
        " AND IDCompania = " & Me.IDCompania.ToString & _
        " AND IDEstadoRegistroSurtido IN (5,6)) "
    End Function


    ''' <summary>
    ''' Returns 1 if the current EtiquetaMaestra has any row in state 5 at this warehouse and
    ''' company, or 0 if it has none.
    ''' </summary>
    Private Function _CreaCadenaCuentaEnAndenEsperaDeCarga() As String
        Return "" & _
        "SELECT COUNT(DISTINCT EtiquetaMaestra) AS nRegistros FROM RegistroSurtido " & _
        " WHERE IDBodega = " & Me.IDBodega.ToString & _
        " AND IDCompania = " & Me.IDCompania.ToString & _
        " AND EtiquetaMaestra = '" & _TextoSQL(Me.EtiquetaMaestra) & "'" & _
        " AND IDEstadoRegistroSurtido = 5 "
    End Function

    ''' <summary>
    ''' Counts distinct docks instead of labels, over rows in state 5 or 6.
    ''' </summary>
    Private Function _CreaCadenaCuentaAndenesEsperaDeCarga() As String
        Return "" & _
        "SELECT COUNT(DISTINCT IDAnden) AS nRegistros FROM RegistroSurtido " & _
        " WHERE IDBodega = " & Me.IDBodega.ToString & _
        " AND IDCompania = " & Me.IDCompania.ToString & _
        " AND IDEstadoRegistroSurtido IN (5,6) "
    End Function

    ''' <summary>
    ''' Counts distinct docks among the state-7 rows whose label has no row left in state 5 or 6.
    ''' The exclusion works by label, so a dock is counted if any one of its labels qualifies.
    ''' </summary>
    Private Function _CreaCadenaCuentaAndenesCargadas() As String
        Return "" & _
        "SELECT COUNT(Distinct IDAnden) AS nRegistros FROM RegistroSurtido " & _
        " WHERE IDBodega = " & Me.IDBodega.ToString & _
        " AND IDCompania = " & Me.IDCompania.ToString & _
        " AND IDEstadoRegistroSurtido = 7" & _
        " AND EtiquetaMaestra  NOT IN" & _
        " (SELECT DISTINCT EtiquetaMaestra FROM RegistroSurtido " & _
        " WHERE IDBodega = " & Me.IDBodega.ToString & _
        " AND IDCompania = " & Me.IDCompania.ToString & _
        " AND IDEstadoRegistroSurtido IN (5,6)) "
    End Function


    ''' <summary>
    ''' MAX returns NULL when the user has no row in state 9 or 10, so the caller has to handle a
    ''' NULL result.
    ''' </summary>
    Private Function _CreaCadenaCuentaMaxPaqueteActual() As String
        'Busca el maximo NumeroPaquete del usuario en los estados 9 y 10
        Return "" & _
        "SELECT MAX(NumeroPaquete) as nRegistros" & _
        " FROM RegistroSurtido" & _
        " WHERE IDEstadoRegistroSurtido IN (9,10)" & _
        " AND IDUsuario = '" & _TextoSQL(Me.IDUsuario) & "'"
    End Function

    ''' <summary>
    ''' Adds up picked minus loaded quantity over the unassigned state-5 rows of one label and
    ''' product, and only over rows that still have something left after loaded plus missing.
    ''' Example: one row picked 10 and loaded 4 is counted; another picked 5, loaded 3 and missing 2
    ''' is left out; the result is 10 - 4 = 6.
    ''' </summary>
    Private Function _CreaCadenaCuentaCantidadTotalPorCargarEtiquetaProducto() As String
        Dim strSQL As String
        strSQL = "SELECT SUM(CantidadSurtida) - SUM(" & General_Module.FtoCampoCantidad("CantidadCargada") & ") as nRegistros"
        strSQL += " FROM RegistroSurtido"
        strSQL += " WHERE EtiquetaMaestra = '" & _TextoSQL(Me.EtiquetaMaestra) & "'"
        strSQL += " AND IDCompania = " & Me.IDCompania.ToString
        strSQL += " AND IDProducto = '" & _TextoSQL(Me.IDProducto) & "'"
        strSQL += " AND IDEstadoRegistroSurtido = 5"
        strSQL += " AND IDUsuario IS NULL"
        strSQL += " AND (CantidadSurtida - (" & General_Module.FtoCampoCantidad("CantidadCargada") & " + " & General_Module.FtoCampoCantidad("CantidadFaltante") & ")) > 0"

        Return strSQL
    End Function


    ''' <summary>
    ''' Filters only by label, with no company or warehouse, and returns one row of weight and
    ''' volume totals even when no row matches.
    ''' </summary>
    Private Function _CreaCadenaTotalPesoVolumenEtiqueta() As String
        Dim strSQL As String
        strSQL = "SELECT SUM(" & General_Module.FtoCampoCantidad("Peso") & ") as Peso, "
        strSQL += "SUM(" & General_Module.FtoCampoCantidad("Volumen") & ") as Volumen"
        strSQL += " FROM RegistroSurtido"
        strSQL += " WHERE EtiquetaMaestra = '" & _TextoSQL(Me.EtiquetaMaestra) & "'"

        Return strSQL
    End Function

    ''' <summary>
    ''' Counts the rows of the current label in state 1.
    ''' </summary>
    Private Function _CreaCadenaCuentaEnTransito() As String
        Dim strSQL As String

        strSQL = "SELECT Count(*) as nRegistros"
        strSQL += " FROM RegistroSurtido"
        strSQL += " WHERE EtiquetaMaestra = '" & _TextoSQL(Me.EtiquetaMaestra) & "'"
        strSQL += " AND IDEstadoRegistroSurtido = 1"

        Return strSQL
    End Function

    ''' <summary>
    ''' Counts rows in states 2, 3 or 4 for the label. _CreaCadenaCuentaEnEmpaque, despite its name,
    ''' returns quantities instead.
    ''' </summary>
    Private Function _CreaCadenaCantidadEnEmpaque() As String
        Dim strSQL As String

        strSQL = "SELECT Count(*) as nRegistros"
        strSQL += " FROM RegistroSurtido"
        strSQL += " WHERE EtiquetaMaestra = '" & _TextoSQL(Me.EtiquetaMaestra) & "'"
        strSQL += " AND IDEstadoRegistroSurtido in (2,3,4)"

        Return strSQL
    End Function

    ''' <summary>
    ''' Returns one row for each pair of shipment and warehouse found under the label, with the
    ''' summed picked quantity, rather than a single nRegistros value.
    ''' </summary>
    Private Function _CreaCadenaCuentaEnEmpaque() As String
        Dim strSQL As String

        strSQL = "SELECT sum(cantidadSurtida) Cantidad,IDEmbarque,IDBodega"
        strSQL += " FROM RegistroSurtido"
        strSQL += " WHERE EtiquetaMaestra = '" & _TextoSQL(Me.EtiquetaMaestra) & "'"
        strSQL += " Group by IDEmbarque,IDBodega"

        Return strSQL
    End Function

    ''' <summary>
    ''' Row count for the label in state 5 alone; the two builders that follow do the same for
    ''' states 6 and 7.
    ''' </summary>
    Private Function _CreaCadenaCuentaListaCarga() As String
        Dim strSQL As String

        strSQL = "SELECT Count(*) as nRegistros"
        strSQL += " FROM RegistroSurtido"
        strSQL += " WHERE EtiquetaMaestra = '" & _TextoSQL(Me.EtiquetaMaestra) & "'"
        strSQL += " AND IDEstadoRegistroSurtido = 5"

        Return strSQL
    End Function

    ''' <summary>
    ''' Counts the rows of the label in state 6.
    ''' </summary>
    Private Function _CreaCadenaCuentaCargando() As String
        Dim strSQL As String

        strSQL = "SELECT Count(*) as nRegistros"
        strSQL += " FROM RegistroSurtido"
        strSQL += " WHERE EtiquetaMaestra = '" & _TextoSQL(Me.EtiquetaMaestra) & "'"
        strSQL += " AND IDEstadoRegistroSurtido = 6"

        Return strSQL
    End Function

    ''' <summary>
    ''' Counts the rows of the label in state 7.
    ''' </summary>
    Private Function _CreaCadenaCuentaCargada() As String
        Dim strSQL As String

        strSQL = "SELECT Count(*) as nRegistros"
        strSQL += " FROM RegistroSurtido"
        strSQL += " WHERE EtiquetaMaestra = '" & _TextoSQL(Me.EtiquetaMaestra) & "'"
        strSQL += " AND IDEstadoRegistroSurtido = 7"

        Return strSQL
    End Function

    ''' <summary>
    ''' Counts the label's rows in state 8, 9 or 10 together.
    ''' </summary>
    Private Function _CreaCadenaCuentaEnStagin() As String
        Dim strSQL As String

        strSQL = "SELECT Count(*) as nRegistros"
        strSQL += " FROM RegistroSurtido"
        strSQL += " WHERE EtiquetaMaestra = '" & _TextoSQL(Me.EtiquetaMaestra) & "'"
        strSQL += " AND IDEstadoRegistroSurtido in (8,9,10)"

        Return strSQL
    End Function

    ''' <summary>
    ''' IDTipoSalida is inserted into the IN list as written, so it may hold one value or a
    ''' comma-separated list such as 1,2.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorDocumentosSalTipoSalida() As String
        Dim strSQL As String

        strSQL = "SELECT COUNT(*) as nRegistros"
        strSQL += " FROM RegistroSurtido AS RS INNER JOIN DocumentoSalida AS DS ON RS.IDDocumentoSalida = DS.IDDocumentoSalida"
        strSQL += " WHERE EtiquetaMaestra= '" & _TextoSQL(Me.EtiquetaMaestra) & "'"
        strSQL += " AND IDTipoSalida IN (" & Me.IDTipoSalida & ")"

        Return strSQL
    End Function


    ''' <summary>
    ''' Same exit-type count as the previous builder, but selected by shipment and shipment line
    ''' instead of by label.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorEmbarqueDetEmbarque() As String
        Dim strSQL As String

        strSQL = "SELECT COUNT(*) as nRegistros"
        strSQL += " FROM RegistroSurtido AS RS INNER JOIN DocumentoSalida AS DS ON RS.IDDocumentoSalida = DS.IDDocumentoSalida"
        strSQL += " WHERE IDEmbarque= '" & _TextoSQL(Me.IDEmbarque) & "'"
        strSQL += " AND IDDetalleEmbarque= " & Me.IDDetalleEmbarque.ToString
        strSQL += " AND IDTipoSalida IN (" & Me.IDTipoSalida & ")"

        Return strSQL
    End Function

    ''' <summary>
    ''' Counts the shipment line's rows still in a state below 7. A result of 0 means every row of
    ''' that line has reached state 7 or higher.
    ''' </summary>
    Private Function _CreaCadenaCuentaListoCierre() As String
        Dim strSQL As String

        strSQL = "SELECT Count(*) as nRegistros"
        strSQL += " FROM RegistroSurtido"
        strSQL += " WHERE IDEmbarque = '" & _TextoSQL(Me.IDEmbarque) & "' and IDDetalleEmbarque = '" & Me.IDDetalleEmbarque & "'"
        strSQL += " AND IDEstadoRegistroSurtido < 7"

        Return strSQL
    End Function


#End Region


End Class
