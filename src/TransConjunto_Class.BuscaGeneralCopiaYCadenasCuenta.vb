' Builds and runs the SQL for TransConjunto transaction records: a filtered search that joins
' ingress and exit documents, a copy of a conjunto's rows into HistTransConjunto, and count
' queries over the current and history tables together. Every method reads its criteria from the
' object's own properties rather than from parameters, so IDConjunto, IDBodega, IDCompania,
' IDTipoTransaccion, the date range and the ordering fields are set first. Statements run through
' the late-bound object returned by General_Module.TipoDB, passing Comando when _EsTransaccion is
' set. The helper's Err and ErrorStr are copied into _Err and _ErrorStr for the caller to check.
' The _CreaCadena functions only return SQL text and execute nothing.
Imports Microsoft.VisualBasic
Imports System.Web.HttpContext
Imports System.Text.RegularExpressions

Partial Public Class TransConjunto_Class
Inherits ConjuntoGenerica_Class

''' <summary>
''' Returns a DataSet whose table is named TransConjunto, holding the rows that pass every filter
''' set on the object. A filter still at its type's default value is skipped, because VB's `&lt;&gt;
''' Nothing` compares against that default.
''' </summary>
Private Function _SeleccionaBuscaGeneral() As DataSet
    '   Recupera las transacciones
    Dim TipoDB As Object

    TipoDB = General_Module.TipoDB("strConnSQL")
    '   Soporte para bases Foxpro
    Call CadenaOuter()

    Dim strSQL As String

    ' The INNER JOIN drops any transaction whose IDDocumentoIngreso has no DocumentoIngreso row.
    ' The LEFT OUTER JOIN keeps rows with no exit document and leaves DS.IDTipoSalida null for
    ' them.
    strSQL = "SELECT TC.IDConjunto, TC.FechaHora, TC.IDUsuario, TC.IDTipoTransaccion, TC.IDBodega, TC.IDCompania, TC.IDTipoContenedor, TC.IDContenedor, TC.IDDocumentoIngreso, "
    strSQL &= " TC.IDDetalleIngreso, DI.IDTipoIngreso, TC.IDDocumentoMovimientoInterno, TC.IDDocumentoSalida, TC.IDDetalleSalida, TC.IDSubDetalleSalida, DS.IDTipoSalida, "
    strSQL &= " TC.IDEstadoCalidad, TC.IDProducto, TC.IDUnidadMedida, TC.IDUbicacion, TC.IDRol, TC.IDEquipo, TC.IDDestino, TC.ConjuntoOrigen, TC.EtiquetaMaestra, TC.Posicion, "
    strSQL &= " TC.LoteInterno, TC.LoteFabricante, TC.LoteProveedor, TC.CajaXConjunto, TC.UnidadXCaja, TC.Cantidad, TC.FechaReanalisis, TC.FechaCaducidad, TC.Observacion, "
    strSQL &= " TC.Nota1, TC.Nota2"
    strSQL &= " FROM TransConjunto AS TC INNER JOIN"
    strSQL &= " DocumentoIngreso AS DI ON TC.IDDocumentoIngreso = DI.IDDocumentoIngreso LEFT OUTER JOIN"
    strSQL &= " DocumentoSalida AS DS ON TC.IDDocumentoSalida = DS.IDDocumentoSalida"
    ' WHERE 1 = 1 lets every optional filter below begin with AND, whether or not an earlier one
    ' was added.
    strSQL &= " WHERE 1 = 1"

    If IDConjunto <> Nothing Then
        ' Prefix match: IDConjunto "A12" becomes LIKE 'A12%' and matches A12, A120 and A12B.
        ' Doubling each quote keeps a quote in the value inside the string literal.
        strSQL &= " AND IDConjunto LIKE '" & Replace(IDConjunto, "'", "''") & "%'"
    End If

    If (FechaHoraInicial <> Nothing) Then
        ' Both date bounds are inclusive, and either may be left unset to leave that end of the
        ' range open.
        strSQL &= " AND FechaHora >= " & General_Module.FormateaFechaHora(FechaHoraInicial)
    End If

    If (FechaHoraFinal <> Nothing) Then
        strSQL &= " AND FechaHora <= " & General_Module.FormateaFechaHora(FechaHoraFinal)
    End If

    If IDBodega <> Nothing Then
        ' Numeric keys are appended unquoted through ToString. Text keys such as
        ' IDDocumentoIngreso, IDEstadoCalidad and IDDestino are quoted and need an exact match
        ' rather than a prefix.
        strSQL &= " AND TC.IDBodega = " & IDBodega.ToString
    End If

    If IDCompania <> Nothing Then
        strSQL &= " AND TC.IDCompania = " & IDCompania.ToString
    End If

    If IDTipoContenedor <> Nothing Then
        strSQL &= " AND TC.IDTipoContenedor = " & IDTipoContenedor.ToString
    End If

    If IDContenedor <> Nothing Then
        strSQL &= " AND IDContenedor LIKE '" & Replace(IDContenedor, "'", "''") & "%'"
    End If

    If IDDocumentoIngreso <> Nothing Then
        strSQL &= " AND TC.IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
    End If

    If IDDetalleIngreso <> Nothing Then
        strSQL &= " AND TC.IDDetalleIngreso = " & IDDetalleIngreso.ToString
    End If

    If IDProducto <> Nothing Then
        strSQL &= " AND TC.IDProducto LIKE '" & Replace(IDProducto, "'", "''") & "%'"
    End If

    If IDUbicacion <> Nothing Then
        strSQL &= " AND TC.IDUbicacion = " & IDUbicacion.ToString
    End If

    If IDEstadoCalidad <> Nothing Then
        strSQL &= " AND TC.IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
    End If

    If LoteInterno <> Nothing Then
        strSQL &= " AND TC.LoteInterno LIKE '" & Replace(LoteInterno, "'", "''") & "%'"
    End If

    '/// Campos nuevos
    If IDOrigen <> Nothing Then
        ' IDOrigen filters on the joined ingress document, not on TransConjunto, so it relies on
        ' the INNER JOIN above.
        strSQL &= " AND DI.IDOrigen = '" & Replace(IDOrigen, "'", "''") & "'"
    End If

    If IDDestino <> Nothing Then
        strSQL &= " AND TC.IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
    End If
    '/// Fin de campos nuevos

    If (CampoOrdena = Nothing) Or (TipoOrdena = Nothing) Then
        ' Default ordering, used when either sort property is unset; both must be present for a
        ' custom ORDER BY.
        strSQL &= " ORDER BY IDConjunto, FechaHora"
    ElseIf _OrdenValido(CStr(CampoOrdena), CStr(TipoOrdena)) Then
        ' The sort text is spliced in as written, only after _OrdenValido accepts it. For example,
        ' "TC.IDBodega, FechaHora" with "desc" gives ORDER BY TC.IDBodega, FechaHora desc, where
        ' the direction applies only to the last column.
        strSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
    Else
        ' An ordering that fails validation falls back to the default without setting any error.
        strSQL &= " ORDER BY IDConjunto, FechaHora"
    End If

    '   La ejecuta
    If _EsTransaccion Then
        ' When _EsTransaccion is set, the query goes through Comando so that it takes part in the
        ' transaction in progress.
        _SeleccionaBuscaGeneral = TipoDB.SeleccionaDB(strSQL, "TransConjunto", Comando)
    Else
        _SeleccionaBuscaGeneral = TipoDB.SeleccionaDB(strSQL, "TransConjunto")
    End If
    ' The error fields are overwritten with whatever the helper reports for this call, so _Err
    ' should be read right after this method.
    _Err = TipoDB.Err
    _ErrorStr = TipoDB.ErrorStr
End Function

''' <summary>
''' Accepts a column list of one or more identifiers, each optionally qualified once (TC.IDBodega),
''' separated by commas with optional spaces, and a direction of ASC or DESC in any case.
''' "IDConjunto, FechaHora" with " desc " passes. "IDConjunto;X", "dbo.T.Col", "1Col" and
''' "LEN(IDConjunto)" fail, and so does any other direction word.
''' </summary>
Private Function _OrdenValido(ByVal Campo As String, ByVal Tipo As String) As Boolean
    '   El campo debe ser uno o varios nombres de columna y el tipo ASC o DESC
    Dim Identificador As String = "[A-Za-z_][A-Za-z0-9_]*(\.[A-Za-z_][A-Za-z0-9_]*)?"
    ' The anchors ^ and $ force the whole string to match. Any character other than letters,
    ' digits, underscores, dots, commas and whitespace therefore rejects it.
    If Not Regex.IsMatch(Campo, "^\s*" & Identificador & "\s*(,\s*" & Identificador & "\s*)*$") Then
        Return False
    End If
    Return Regex.IsMatch(Tipo, "^\s*(ASC|DESC)\s*$", RegexOptions.IgnoreCase)
End Function

''' <summary>
''' Maps a combo index to a name: 0 gives IDConjunto, 1 gives Bodega and 2 gives Compania. Any other
''' index matches no Case, and the function returns Nothing, the default of its implicit return
''' variable.
''' </summary>
Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String

    '   Reinicia el nombre de los combos
    Select Case Seleccion
        Case 0
            _ComboSeleccion = "IDConjunto"
        Case 1
            _ComboSeleccion = "Bodega"
        Case 2
            _ComboSeleccion = "Compania"
    End Select
End Function

''' <summary>
''' Clears the record fields and the error state so the object can hold another record.
''' FechaHoraInicial, FechaHoraFinal, CampoOrdena, TipoOrdena, IDOrigen, FacturaOriginal,
''' IDRecepcionTransporte and Precio are not assigned here, so they keep their values across a
''' reset.
''' </summary>
Private Sub _Reinicia()
    IDConjunto = Nothing

    FechaHora = Nothing
    IDUsuario = Nothing
    IDTipoTransaccion = Nothing
    IDBodega = Nothing
    IDCompania = Nothing
    IDTipoContenedor = Nothing
    IDContenedor = Nothing

    IDDocumentoIngreso = Nothing
    IDDetalleIngreso = Nothing
    IDDocumentoMovimientoInterno = Nothing
    IDDocumentoSalida = Nothing
    IDDetalleSalida = Nothing
    IDSubdetalleSalida = Nothing
    IDEstadoCalidad = Nothing
    IDProducto = Nothing
    IDUnidadMedida = Nothing
    IDUbicacion = Nothing
    IDRol = Nothing
    IDEquipo = Nothing
    IDDestino = Nothing
    ConjuntoOrigen = Nothing
    EtiquetaMaestra = Nothing
    Posicion = Nothing
    LoteInterno = Nothing
    LoteFabricante = Nothing
    LoteProveedor = Nothing
    CajaXConjunto = Nothing
    UnidadXCaja = Nothing
    Cantidad = Nothing

    FechaReanalisis = Nothing
    FechaCaducidad = Nothing
    Observacion = Nothing
    Nota1 = Nothing
    Nota2 = Nothing
    ' Resetting the error fields here stops an error from an earlier call from showing up after
    ' the next one.
    _Err = Nothing
    _ErrorStr = Nothing

End Sub

''' <summary>
''' Fills this transaction from a Conjunto_Class by plain property assignment. FechaHora, IDUsuario,
''' IDTipoTransaccion, IDDocumentoMovimientoInterno and the exit document fields are not taken from
''' the conjunto, so they keep whatever values they already had.
''' </summary>
Private Sub _CopiaConjunto(ByVal _Conjunto As Conjunto_Class)
    '   Copia las propiedades del conjunto al historico
    IDConjunto = _Conjunto.IDConjunto
    IDBodega = _Conjunto.IDBodega
    IDCompania = _Conjunto.IDCompania
    IDTipoContenedor = _Conjunto.IDTipoContenedor
    IDContenedor = _Conjunto.IDContenedor
    IDDocumentoIngreso = _Conjunto.IDDocumentoIngreso
    IDDetalleIngreso = _Conjunto.IDDetalleIngreso
    IDEstadoCalidad = _Conjunto.IDEstadoCalidad
    IDProducto = _Conjunto.IDProducto
    IDUnidadMedida = _Conjunto.IDUnidadMedida
    IDUbicacion = _Conjunto.IDUbicacion
    IDDestino = _Conjunto.IDDestino
    ConjuntoOrigen = _Conjunto.ConjuntoOrigen
    EtiquetaMaestra = _Conjunto.EtiquetaMaestra
    Posicion = _Conjunto.Posicion
    LoteInterno = _Conjunto.LoteInterno
    LoteFabricante = _Conjunto.LoteFabricante
    LoteProveedor = _Conjunto.LoteProveedor
    FacturaOriginal = _Conjunto.FacturaOriginal
    IDRecepcionTransporte = _Conjunto.IDRecepcionTransporte
    CajaXConjunto = _Conjunto.CajaXConjunto
    UnidadXCaja = _Conjunto.UnidadXCaja
    Cantidad = _Conjunto.Cantidad
    FechaReanalisis = _Conjunto.FechaReanalisis
    FechaCaducidad = _Conjunto.FechaCaducidad
    Observacion = _Conjunto.Observacion
    Nota1 = _Conjunto.Nota1
    Nota2 = _Conjunto.Nota2
    Precio = _Conjunto.Precio
End Sub

''' <summary>
''' Appends to HistTransConjunto a copy of every TransConjunto row whose IDConjunto equals the
''' current one, whatever its FechaHora, user or transaction type. The copy is a single INSERT ...
''' SELECT run by the database. The rows stay in TransConjunto, and if none match, nothing is
''' inserted.
''' </summary>
Private Sub _CopiaAHistorico()
    '   Copia el registro al historico
    Dim TipoDB As Object

    TipoDB = General_Module.TipoDB("strConnSQL")

    Dim strSQL As String
    ' The two column lists are matched by position. A column added to one list must go at the same
    ' place in the other, and both tables must have it.
    strSQL = "INSERT INTO HistTransConjunto(IDConjunto, FechaHora, IDUsuario, IDTipoTransaccion, IDBodega,"
    strSQL &= " IDCompania, IDTipoContenedor, IDContenedor, IDDocumentoIngreso, IDDetalleIngreso, IDDocumentoMovimientoInterno,"
    strSQL &= " IDDocumentoSalida, IDDetalleSalida, IDSubdetalleSalida, IDEstadoCalidad, IDProducto,"
    strSQL &= " IDUnidadMedida, IDUbicacion, IDRol, IDEquipo, IDDestino, ConjuntoOrigen, EtiquetaMaestra, Posicion, LoteInterno, LoteFabricante, LoteProveedor,FacturaOriginal,IDRecepcionTransporte,"
    strSQL &= " CajaXConjunto, UnidadXCaja, Cantidad, FechaReanalisis, FechaCaducidad, Observacion, Nota1, Nota2,Precio,FechaFabricacion,Pedimento,FechaPedimento,Peso,IDEstadoInterfaz,"
    strSQL &= " IDEstadoInterfaz2,IDEstadoInterfaz3,IDEstadoInterfaz4,IDEstadoInterfaz5,IDEstadoInterfaz6,IDEstadoInterfaz7,IDEstadoInterfaz8,IDEstadoInterfaz9,IDEstadoInterfaz10,IDEstadoInterfaz11)"
    strSQL &= " SELECT IDConjunto, FechaHora, IDUsuario, IDTipoTransaccion, IDBodega,"
    strSQL &= " IDCompania, IDTipoContenedor, IDContenedor, IDDocumentoIngreso, IDDetalleIngreso, IDDocumentoMovimientoInterno,"
    strSQL &= " IDDocumentoSalida, IDDetalleSalida, IDSubdetalleSalida, IDEstadoCalidad, IDProducto,"
    strSQL &= " IDUnidadMedida, IDUbicacion, IDRol, IDEquipo, IDDestino, ConjuntoOrigen, EtiquetaMaestra, Posicion, LoteInterno, LoteFabricante, LoteProveedor,FacturaOriginal,IDRecepcionTransporte,"
    strSQL &= " CajaXConjunto, UnidadXCaja, Cantidad, FechaReanalisis, FechaCaducidad, Observacion, Nota1, Nota2,Precio,FechaFabricacion,Pedimento,FechaPedimento,Peso,IDEstadoInterfaz,"
    strSQL &= " IDEstadoInterfaz2,IDEstadoInterfaz3,IDEstadoInterfaz4,IDEstadoInterfaz5,IDEstadoInterfaz6,IDEstadoInterfaz7,IDEstadoInterfaz8,IDEstadoInterfaz9,IDEstadoInterfaz10,IDEstadoInterfaz11"
    strSQL &= " FROM TransConjunto"

    ' Only IDConjunto chooses the rows; FechaHora, IDUsuario and IDTipoTransaccion are not used
    ' here.
    strSQL &= " WHERE IDConjunto = '" & Replace(IDConjunto, "'", "''") & "'"

    If _EsTransaccion Then
        ' With _EsTransaccion set, the INSERT goes through Comando, as the search does.
        TipoDB.EjecutaDB(strSQL, Comando)
    Else
        TipoDB.EjecutaDB(strSQL)
    End If

    _Err = TipoDB.Err
    _ErrorStr = TipoDB.ErrorStr
End Sub

''' <summary>
''' Returns SQL yielding one row whose nRegistros is the number of TransConjunto rows matching
''' IDConjunto, FechaHora, IDUsuario and IDTipoTransaccion all together. A result of 0 means that
''' combination is not stored. FechaHora must match exactly, so a different time part gives 0.
''' </summary>
Private Function _CreaCadenaCuentaPorLlave() As String
    Dim strSQL As String

    strSQL = "SELECT Count(*) as nRegistros"
    strSQL &= " FROM TransConjunto"
    strSQL &= " WHERE IDConjunto = '" & Replace(IDConjunto, "'", "''") & "'"
    strSQL &= " AND FechaHora = " & General_Module.FormateaFechaHora(FechaHora)
    strSQL &= " AND IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
    strSQL &= " AND IDTipoTransaccion = " & IDTipoTransaccion.ToString

    Return strSQL
End Function

''' <summary>
''' Returns SQL that totals Cantidad for one conjunto and transaction type in the current table
''' only; despite the nRegistros alias, it is a quantity, not a row count. Rows of 5 and 3 give 8.
''' With no matching rows, SQL SUM returns NULL rather than 0.
''' </summary>
Private Function _CreaCadenaCuentaTotalXTipoTransConjunto() As String
    Dim strSQL As String

    strSQL = "SELECT SUM(Cantidad) as nRegistros"
    strSQL &= " FROM TransConjunto"
    strSQL &= " WHERE IDConjunto = '" & Replace(IDConjunto, "'", "''") & "'"
    strSQL &= " AND IDTipoTransaccion = " & IDTipoTransaccion.ToString


    Return strSQL
End Function

''' <summary>
''' Counts transactions of one type for a warehouse and company across the current and history
''' tables. Each branch counts its own table and the outer SUM adds them, so 7 current rows and 3
''' historic rows give 10. IDBodega, IDCompania and IDTipoTransaccion are always written into the
''' WHERE clause, even at their default value.
''' </summary>
Private Function _CreaCadenaCuentaPorTipoTransaccion() As String
    Dim strSQL As String

    strSQL = "SELECT SUM(nRegistros) as nRegistros FROM ("

    strSQL &= "SELECT Count(*) as nRegistros"
    strSQL &= " FROM TransConjunto"
    strSQL &= " WHERE IDBodega = " & IDBodega.ToString
    strSQL &= " AND IDCompania = " & IDCompania.ToString
    strSQL &= " AND IDTipoTransaccion = " & IDTipoTransaccion.ToString
    If (FechaHoraInicial <> Nothing) Then
        strSQL &= " AND FechaHora >= " & General_Module.FormateaFechaHora(FechaHoraInicial)
    End If
    If (FechaHoraFinal <> Nothing) Then
        strSQL &= " AND FechaHora <= " & General_Module.FormateaFechaHora(FechaHoraFinal)
    End If

    ' UNION ALL keeps both counts. A plain UNION would merge equal counts, so 4 and 4 would sum to
    ' 4 instead of 8.
    strSQL &= " UNION ALL "

    strSQL &= "SELECT Count(*) as nRegistros"
    strSQL &= " FROM HistTransConjunto"
    strSQL &= " WHERE IDBodega = " & IDBodega.ToString
    strSQL &= " AND IDCompania = " & IDCompania.ToString
    strSQL &= " AND IDTipoTransaccion = " & IDTipoTransaccion.ToString
    If (FechaHoraInicial <> Nothing) Then
        strSQL &= " AND FechaHora >= " & General_Module.FormateaFechaHora(FechaHoraInicial)
    End If
    If (FechaHoraFinal <> Nothing) Then
        strSQL &= " AND FechaHora <= " & General_Module.FormateaFechaHora(FechaHoraFinal)
    End If

    strSQL &= ") AS Transacciones"

    Return strSQL
End Function

''' <summary>
''' Counts the distinct users who made transactions of this type in either table. The innermost
''' queries give one row per user per table, the middle query regroups by user so that a user found
''' in both tables becomes one row, and the outer Count counts those rows. User A with 5 current and
''' 3 historic rows, plus user B with 2 historic rows, gives A,A,B, then A,B, then 2.
''' </summary>
Private Function _CreaCadenaCuentaUsuarioPorTipoTransaccion() As String
    Dim strSQL As String

    strSQL = "SELECT Count(nRegistros) as nRegistros FROM ("

    strSQL &= "SELECT Count(*) as nRegistros FROM ("

    strSQL &= "SELECT IDUsuario, Count(*) as nRegistros"
    strSQL &= " FROM TransConjunto"
    strSQL &= " WHERE IDBodega = " & IDBodega.ToString
    strSQL &= " AND IDCompania = " & IDCompania.ToString
    strSQL &= " AND IDTipoTransaccion = " & IDTipoTransaccion.ToString
    If (FechaHoraInicial <> Nothing) Then
        strSQL &= " AND FechaHora >= " & General_Module.FormateaFechaHora(FechaHoraInicial)
    End If
    If (FechaHoraFinal <> Nothing) Then
        strSQL &= " AND FechaHora <= " & General_Module.FormateaFechaHora(FechaHoraFinal)
    End If
    strSQL &= " GROUP BY IDUsuario"

    strSQL &= " UNION ALL "

    strSQL &= "SELECT IDUsuario, Count(*) as nRegistros"
    strSQL &= " FROM HistTransConjunto"
    strSQL &= " WHERE IDBodega = " & IDBodega.ToString
    strSQL &= " AND IDCompania = " & IDCompania.ToString
    strSQL &= " AND IDTipoTransaccion = " & IDTipoTransaccion.ToString
    If (FechaHoraInicial <> Nothing) Then
        strSQL &= " AND FechaHora >= " & General_Module.FormateaFechaHora(FechaHoraInicial)
    End If
    If (FechaHoraFinal <> Nothing) Then
        strSQL &= " AND FechaHora <= " & General_Module.FormateaFechaHora(FechaHoraFinal)
    End If
    ' Grouping the union inside Usu by IDUsuario removes the per-table duplicates; the per-user
    ' totals are not kept.
    strSQL &= " GROUP BY IDUsuario) AS Usu GROUP BY IDUsuario"

    strSQL &= " ) AS Usuarios"

    Return strSQL
End Function

''' <summary>
''' Same sum as _CreaCadenaCuentaPorTipoTransaccion, but over the fixed type set (1,2,3,4,21,41)
''' instead of IDTipoTransaccion, which is not read here.
''' </summary>
Private Function _CreaCadenaCuentaTipoTransaccionIngreso() As String
    Dim strSQL As String

    strSQL = "SELECT SUM(nRegistros) as nRegistros FROM ("

    strSQL &= "SELECT Count(*) as nRegistros"
    strSQL &= " FROM TransConjunto"
    strSQL &= " WHERE IDBodega = " & IDBodega.ToString
    strSQL &= " AND IDCompania = " & IDCompania.ToString
    ' The same type list appears in both branches and in _CreaCadenaCuentaUsuarioPorIngreso.
    ' Changing it in only one place makes the counts disagree.
    strSQL &= " AND IDTipoTransaccion IN (1,2,3,4,21,41)"
    If (FechaHoraInicial <> Nothing) Then
        strSQL &= " AND FechaHora >= " & General_Module.FormateaFechaHora(FechaHoraInicial)
    End If
    If (FechaHoraFinal <> Nothing) Then
        strSQL &= " AND FechaHora <= " & General_Module.FormateaFechaHora(FechaHoraFinal)
    End If

    strSQL &= " UNION ALL "

    strSQL &= "SELECT Count(*) as nRegistros"
    strSQL &= " FROM HistTransConjunto"
    strSQL &= " WHERE IDBodega = " & IDBodega.ToString
    strSQL &= " AND IDCompania = " & IDCompania.ToString
    strSQL &= " AND IDTipoTransaccion IN (1,2,3,4,21,41)"
    If (FechaHoraInicial <> Nothing) Then
        strSQL &= " AND FechaHora >= " & General_Module.FormateaFechaHora(FechaHoraInicial)
    End If
    If (FechaHoraFinal <> Nothing) Then
        strSQL &= " AND FechaHora <= " & General_Module.FormateaFechaHora(FechaHoraFinal)
    End If

    strSQL &= ") AS Transacciones"

    Return strSQL
End Function

''' <summary>
''' Distinct-user count built like _CreaCadenaCuentaUsuarioPorTipoTransaccion, limited to the same
''' type set as _CreaCadenaCuentaTipoTransaccionIngreso.
''' </summary>
Private Function _CreaCadenaCuentaUsuarioPorIngreso() As String
    Dim strSQL As String

    strSQL = "SELECT Count(nRegistros) as nRegistros FROM ("

    strSQL &= "SELECT Count(*) as nRegistros FROM ("

    strSQL &= "SELECT IDUsuario, Count(*) as nRegistros"
    strSQL &= " FROM TransConjunto"
    strSQL &= " WHERE IDBodega = " & IDBodega.ToString
    strSQL &= " AND IDCompania = " & IDCompania.ToString
    strSQL &= " AND IDTipoTransaccion IN (1,2,3,4,21,41)"
    If (FechaHoraInicial <> Nothing) Then
        strSQL &= " AND FechaHora >= " & General_Module.FormateaFechaHora(FechaHoraInicial)
    End If
    If (FechaHoraFinal <> Nothing) Then
        strSQL &= " AND FechaHora <= " & General_Module.FormateaFechaHora(FechaHoraFinal)
    End If
    strSQL &= " GROUP BY IDUsuario"

    strSQL &= " UNION ALL "

    strSQL &= "SELECT IDUsuario, Count(*) as nRegistros"
    strSQL &= " FROM HistTransConjunto"
    strSQL &= " WHERE IDBodega = " & IDBodega.ToString
    strSQL &= " AND IDCompania = " & IDCompania.ToString
    strSQL &= " AND IDTipoTransaccion IN (1,2,3,4,21,41)"
    If (FechaHoraInicial <> Nothing) Then
        strSQL &= " AND FechaHora >= " & General_Module.FormateaFechaHora(FechaHoraInicial)
    End If
    If (FechaHoraFinal <> Nothing) Then
        strSQL &= " AND FechaHora <= " & General_Module.FormateaFechaHora(FechaHoraFinal)
    End If
    strSQL &= " GROUP BY IDUsuario) AS Usu GROUP BY IDUsuario"

    strSQL &= " ) AS Usuarios"

    Return strSQL
End Function

''' <summary>
''' Transaction count over the set (8,9,10,11,12,13,14,15,20,21) in both tables. Type 21 is also in
''' the ingress set, so a type-21 row is counted by both methods, and their results cannot simply be
''' added.
''' </summary>
Private Function _CreaCadenaCuentaTipoTransaccionMovtoInterno() As String
    Dim strSQL As String

    strSQL = "SELECT SUM(nRegistros) as nRegistros FROM ("

    strSQL &= "SELECT Count(*) as nRegistros"
    strSQL &= " FROM TransConjunto"
    strSQL &= " WHERE IDBodega = " & IDBodega.ToString
    strSQL &= " AND IDCompania = " & IDCompania.ToString
    strSQL &= " AND IDTipoTransaccion IN (8,9,10,11,12,13,14,15,20,21)"
    If (FechaHoraInicial <> Nothing) Then
        strSQL &= " AND FechaHora >= " & General_Module.FormateaFechaHora(FechaHoraInicial)
    End If
    If (FechaHoraFinal <> Nothing) Then
        strSQL &= " AND FechaHora <= " & General_Module.FormateaFechaHora(FechaHoraFinal)
    End If

    strSQL &= " UNION ALL "

    strSQL &= "SELECT Count(*) as nRegistros"
    strSQL &= " FROM HistTransConjunto"
    strSQL &= " WHERE IDBodega = " & IDBodega.ToString
    strSQL &= " AND IDCompania = " & IDCompania.ToString
    strSQL &= " AND IDTipoTransaccion IN (8,9,10,11,12,13,14,15,20,21)"
    If (FechaHoraInicial <> Nothing) Then
        strSQL &= " AND FechaHora >= " & General_Module.FormateaFechaHora(FechaHoraInicial)
    End If
    If (FechaHoraFinal <> Nothing) Then
        strSQL &= " AND FechaHora <= " & General_Module.FormateaFechaHora(FechaHoraFinal)
    End If

    strSQL &= ") AS Transacciones"

    Return strSQL
End Function

''' <summary>
''' Distinct users for the same type set as _CreaCadenaCuentaTipoTransaccionMovtoInterno, using the
''' same three levels of grouping.
''' </summary>
Private Function _CreaCadenaCuentaUsuarioPorMovtoInterno() As String
    Dim strSQL As String

    strSQL = "SELECT Count(nRegistros) as nRegistros FROM ("

    strSQL &= "SELECT Count(*) as nRegistros FROM ("

    strSQL &= "SELECT IDUsuario, Count(*) as nRegistros"
    strSQL &= " FROM TransConjunto"
    strSQL &= " WHERE IDBodega = " & IDBodega.ToString
    strSQL &= " AND IDCompania = " & IDCompania.ToString
    strSQL &= " AND IDTipoTransaccion IN (8,9,10,11,12,13,14,15,20,21)"
    If (FechaHoraInicial <> Nothing) Then
        strSQL &= " AND FechaHora >= " & General_Module.FormateaFechaHora(FechaHoraInicial)
    End If
    If (FechaHoraFinal <> Nothing) Then
        strSQL &= " AND FechaHora <= " & General_Module.FormateaFechaHora(FechaHoraFinal)
    End If
    strSQL &= " GROUP BY IDUsuario"

    strSQL &= " UNION ALL "

    strSQL &= "SELECT IDUsuario, Count(*) as nRegistros"
    strSQL &= " FROM HistTransConjunto"
    strSQL &= " WHERE IDBodega = " & IDBodega.ToString
    strSQL &= " AND IDCompania = " & IDCompania.ToString
    strSQL &= " AND IDTipoTransaccion IN (8,9,10,11,12,13,14,15,20,21)"
    If (FechaHoraInicial <> Nothing) Then
        strSQL &= " AND FechaHora >= " & General_Module.FormateaFechaHora(FechaHoraInicial)
    End If
    If (FechaHoraFinal <> Nothing) Then
        strSQL &= " AND FechaHora <= " & General_Module.FormateaFechaHora(FechaHoraFinal)
    End If
    strSQL &= " GROUP BY IDUsuario) AS Usu GROUP BY IDUsuario"

    strSQL &= " ) AS Usuarios"

    Return strSQL
End Function

''' <summary>
''' Transaction count over types 5, 6 and 7 in both tables; none of these types is in the ingress or
''' internal movement lists.
''' </summary>
Private Function _CreaCadenaCuentaTipoTransaccionSalida() As String
    Dim strSQL As String

    strSQL = "SELECT SUM(nRegistros) as nRegistros FROM ("

    strSQL &= "SELECT Count(*) as nRegistros"
    strSQL &= " FROM TransConjunto"
    strSQL &= " WHERE IDBodega = " & IDBodega.ToString
    strSQL &= " AND IDCompania = " & IDCompania.ToString
    strSQL &= " AND IDTipoTransaccion IN (5,6,7)"
    If (FechaHoraInicial <> Nothing) Then
        strSQL &= " AND FechaHora >= " & General_Module.FormateaFechaHora(FechaHoraInicial)
    End If
    If (FechaHoraFinal <> Nothing) Then
        strSQL &= " AND FechaHora <= " & General_Module.FormateaFechaHora(FechaHoraFinal)
    End If

    strSQL &= " UNION ALL "

    strSQL &= "SELECT Count(*) as nRegistros"
    strSQL &= " FROM HistTransConjunto"
    strSQL &= " WHERE IDBodega = " & IDBodega.ToString
    strSQL &= " AND IDCompania = " & IDCompania.ToString
    strSQL &= " AND IDTipoTransaccion IN (5,6,7)"
    If (FechaHoraInicial <> Nothing) Then
        strSQL &= " AND FechaHora >= " & General_Module.FormateaFechaHora(FechaHoraInicial)
    End If
    If (FechaHoraFinal <> Nothing) Then
        strSQL &= " AND FechaHora <= " & General_Module.FormateaFechaHora(FechaHoraFinal)
    End If

    strSQL &= ") AS Transacciones"

    Return strSQL
End Function

''' <summary>
''' Distinct users for types 5, 6 and 7. A user found only in history counts once, and so does a
''' user found in both tables.
''' </summary>
Private Function _CreaCadenaCuentaUsuarioPorSalida() As String
    Dim strSQL As String

    strSQL = "SELECT Count(nRegistros) as nRegistros FROM ("

    strSQL &= "SELECT Count(*) as nRegistros FROM ("

    strSQL &= "SELECT IDUsuario, Count(*) as nRegistros"
    strSQL &= " FROM TransConjunto"
    strSQL &= " WHERE IDBodega = " & IDBodega.ToString
    strSQL &= " AND IDCompania = " & IDCompania.ToString
    strSQL &= " AND IDTipoTransaccion IN (5,6,7)"
    If (FechaHoraInicial <> Nothing) Then
        strSQL &= " AND FechaHora >= " & General_Module.FormateaFechaHora(FechaHoraInicial)
    End If
    If (FechaHoraFinal <> Nothing) Then
        strSQL &= " AND FechaHora <= " & General_Module.FormateaFechaHora(FechaHoraFinal)
    End If
    strSQL &= " GROUP BY IDUsuario"

    strSQL &= " UNION ALL "

    strSQL &= "SELECT IDUsuario, Count(*) as nRegistros"
    strSQL &= " FROM HistTransConjunto"
    strSQL &= " WHERE IDBodega = " & IDBodega.ToString
    strSQL &= " AND IDCompania = " & IDCompania.ToString
    strSQL &= " AND IDTipoTransaccion IN (5,6,7)"
    If (FechaHoraInicial <> Nothing) Then
        strSQL &= " AND FechaHora >= " & General_Module.FormateaFechaHora(FechaHoraInicial)
    End If
    If (FechaHoraFinal <> Nothing) Then
        strSQL &= " AND FechaHora <= " & General_Module.FormateaFechaHora(FechaHoraFinal)
    End If
    strSQL &= " GROUP BY IDUsuario) AS Usu GROUP BY IDUsuario"

    strSQL &= " ) AS Usuarios"

    Return strSQL
End Function

End Class
