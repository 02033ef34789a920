' Maps one row of the DetalleTareaResurtido table to properties, and builds the SQL text that
' inserts, updates, deletes, reads and counts those rows. Callers fill the properties first and
' then call a public method. Each public method forwards to a private twin, which builds a
' statement from the current property values, hands it to the late-bound object returned by
' TipoDB("strConnSQL"), and copies that object's Err and ErrorStr into the inherited _Err and
' _ErrorStr. Once Comando has been assigned, every statement is handed over together with that
' command. Zero numbers, empty strings and default dates are written as SQL NULL, and the
' SeleccionaProceso loaders read NULL back into those same defaults.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Web

''' <summary>
''' Holds one DetalleTareaResurtido row in memory. Agrega, Elimina(), Modifica(), SeleccionaLlave
''' and SeleccionaProceso() find their row by IDTarea alone. The bulk deletes, the summary queries
''' and the counts are scoped by IDBodega and IDCompania instead.
''' </summary>
Public Class DetalleTareaResurtido_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Late-bound command object passed as an extra argument to EjecutaDB and SeleccionaDB; it is
    ''' only used while _EsTransaccion is True.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Starts False, so statements run without Comando. Only the Comando setter turns it on, and
    ''' nothing in this class turns it back off, not even Reinicia.
    ''' </summary>
    Private _EsTransaccion As Boolean = False

    ''' <summary>
    ''' Assigning any value, including Nothing, switches the instance to transactional mode. Set it
    ''' before Agrega, Modifica, Elimina or a query if that statement must go through the shared
    ''' command.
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

    ''' <summary>
    ''' Backing fields for the 21 table columns, in the same order as the INSERT, UPDATE and SELECT
    ''' lists below. A new column has to be added to each of those lists, to _CamposOrdena, to both
    ''' SeleccionaProceso loaders and to _Reinicia.
    ''' </summary>
    Private _IDTarea As String
    Private _IDCompania As Int64
    Private _IDProducto As String
    Private _IDBodega As Int64
    Private _IDUbicacionDestino As Int64
    Private _IDTipoReposicion As Int32
    ''' <summary>
    ''' Always written, never as NULL. ModificaPrioridad rewrites only this column.
    ''' </summary>
    Private _FechaHoraSolicitud As DateTime
    Private _IDEstadoCalidad As String
    Private _IDTipoContenedor As Int32
    Private _IDTipoLote As String
    Private _Lote As String
    Private _CajaXConjunto As Int64
    Private _UnidadXCaja As Double
    ''' <summary>
    ''' Written through FormateaFecha rather than FormateaFechaHora. An unset (default) DateTime is
    ''' written as NULL.
    ''' </summary>
    Private _FechaCaducidad As DateTime
    Private _IDUbicacionOrigen As Int64
    Private _IDConjunto As String
    Private _Cantidad As Double
    Private _IDUsuario As String
    Private _IDEquipo As Int32
    ''' <summary>
    ''' Written as a plain number in inserts and updates, so 0 is stored as 0 rather than NULL. The
    ''' queries, counts and deletes below select rows by its values 4, 5 and 8.
    ''' </summary>
    Private _IDEstadoTarea As Int32
    Private _FechaHoraTraspaso As DateTime
    ''' <summary>
    ''' Has no column in DetalleTareaResurtido. It only feeds the C.IDContenedor filter of the
    ''' TareasResurtidasContenedor query.
    ''' </summary>
    Private _IDContenedor As String

    Public Property IDTarea() As String
        Get
            Return _IDTarea
        End Get
        Set(ByVal Value As String)
            _IDTarea = Value
        End Set
    End Property

    Public Property IDCompania() As Int64
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As Int64)
            _IDCompania = Value
        End Set
    End Property

    Public Property IDProducto() As String
        Get
            Return _IDProducto
        End Get
        Set(ByVal Value As String)
            _IDProducto = Value
        End Set
    End Property

    Public Property IDBodega() As Int64
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Int64)
            _IDBodega = Value
        End Set
    End Property

    Public Property IDUbicacionDestino() As Int64
        Get
            Return _IDUbicacionDestino
        End Get
        Set(ByVal Value As Int64)
            _IDUbicacionDestino = Value
        End Set
    End Property

    Public Property IDTipoReposicion() As Int32
        Get
            Return _IDTipoReposicion
        End Get
        Set(ByVal Value As Int32)
            _IDTipoReposicion = Value
        End Set
    End Property

    Public Property FechaHoraSolicitud() As DateTime
        Get
            Return _FechaHoraSolicitud
        End Get
        Set(ByVal Value As DateTime)
            _FechaHoraSolicitud = Value
        End Set
    End Property

    Public Property IDEstadoCalidad() As String
        Get
            Return _IDEstadoCalidad
        End Get
        Set(ByVal Value As String)
            _IDEstadoCalidad = Value
        End Set
    End Property

    Public Property IDTipoContenedor() As Int32
        Get
            Return _IDTipoContenedor
        End Get
        Set(ByVal Value As Int32)
            _IDTipoContenedor = Value
        End Set
    End Property

    Public Property IDTipoLote() As String
        Get
            Return _IDTipoLote
        End Get
        Set(ByVal Value As String)
            _IDTipoLote = Value
        End Set
    End Property

    Public Property Lote() As String
        Get
            Return _Lote
        End Get
        Set(ByVal Value As String)
            _Lote = Value
        End Set
    End Property

    Public Property CajaXConjunto() As Int64
        Get
            Return _CajaXConjunto
        End Get
        Set(ByVal Value As Int64)
            _CajaXConjunto = Value
        End Set
    End Property

    ''' <summary>
    ''' Rounded to nDECIMALES places both when stored and when read, using Math.Round's default
    ''' round-half-to-even. If nDECIMALES were 1, then 1.25 would become 1.2 and 1.75 would become
    ''' 1.8.
    ''' </summary>
    Public Property UnidadXCaja() As Double
        Get
            Return Math.Round(_UnidadXCaja, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _UnidadXCaja = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    Public Property FechaCaducidad() As DateTime
        Get
            Return _FechaCaducidad
        End Get
        Set(ByVal Value As DateTime)
            _FechaCaducidad = Value
        End Set
    End Property

    Public Property IDUbicacionOrigen() As Int64
        Get
            Return _IDUbicacionOrigen
        End Get
        Set(ByVal Value As Int64)
            _IDUbicacionOrigen = Value
        End Set
    End Property

    Public Property IDConjunto() As String
        Get
            Return _IDConjunto
        End Get
        Set(ByVal Value As String)
            _IDConjunto = Value
        End Set
    End Property

    ''' <summary>
    ''' Same rounding as UnidadXCaja. A value that rounds to 0 is later written as NULL by Agrega
    ''' and Modifica; with one decimal place, 0.04 becomes 0.0 and is stored as NULL.
    ''' </summary>
    Public Property Cantidad() As Double
        Get
            Return Math.Round(_Cantidad, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _Cantidad = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    Public Property IDUsuario() As String
        Get
            Return _IDUsuario
        End Get
        Set(ByVal Value As String)
            _IDUsuario = Value
        End Set
    End Property

    Public Property IDEquipo() As Int32
        Get
            Return _IDEquipo
        End Get
        Set(ByVal Value As Int32)
            _IDEquipo = Value
        End Set
    End Property

    Public Property IDEstadoTarea() As Int32
        Get
            Return _IDEstadoTarea
        End Get
        Set(ByVal Value As Int32)
            _IDEstadoTarea = Value
        End Set
    End Property

    Public Property FechaHoraTraspaso() As DateTime
        Get
            Return _FechaHoraTraspaso
        End Get
        Set(ByVal Value As DateTime)
            _FechaHoraTraspaso = Value
        End Set
    End Property

    Public Property IDContenedor() As String
        Get
            Return _IDContenedor
        End Get
        Set(ByVal Value As String)
            _IDContenedor = Value
        End Set
    End Property

    ''' <summary>
    ''' Doubles every single quote so the value can sit inside a quoted SQL literal. For example,
    ''' a'b becomes a''b, which the database reads back as a'b. Every string placed between quotes
    ''' in this class passes through here.
    ''' </summary>
    Private Function _Escapa(ByVal Valor As String) As String
        Return Replace(Valor, "'", "''")
    End Function

    ''' <summary>
    ''' Column names a caller may put in an ORDER BY. _CreaOrden accepts a field only if it matches
    ''' one of these entries. IDContenedor is absent because the table has no such column.
    ''' </summary>
    Private Shared ReadOnly _CamposOrdena As String() = { _
        "IDTarea", "IDCompania", "IDProducto", "IDBodega", "IDUbicacionDestino", _
        "IDTipoReposicion", "FechaHoraSolicitud", "IDEstadoCalidad", _
        "IDTipoContenedor", "IDTipoLote", "Lote", "CajaXConjunto", "UnidadXCaja", _
        "FechaCaducidad", "IDUbicacionOrigen", "IDConjunto", "Cantidad", _
        "IDUsuario", "IDEquipo", "IDEstadoTarea", "FechaHoraTraspaso"}

    ''' <summary>
    ''' Builds an ORDER BY clause from CampoOrdena and TipoOrdena, or returns Nothing so the caller
    ''' falls back to its default order. Tipo must be ASC or DESC after trimming and upper-casing.
    ''' Campo is a comma list, and every item must match _CamposOrdena ignoring case; each item is
    ''' then replaced with the list's own spelling. Example: Campo " lote,CANTIDAD" with Tipo "desc"
    ''' gives " ORDER BY Lote,Cantidad DESC", while Campo "Lote,Precio" gives Nothing.
    ''' </summary>
    Private Function _CreaOrden(ByVal Campo As String, ByVal Tipo As String) As String
        Dim strTipo As String = UCase(Trim(Tipo))
        If strTipo <> "ASC" AndAlso strTipo <> "DESC" Then
            Return Nothing
        End If
        ' The single direction is appended once at the end, so in SQL it applies only to the last
        ' field. Earlier fields keep the default ascending order.
        Dim Partes As String() = Split(Campo, ",")
        For i As Integer = 0 To Partes.Length - 1
            Dim Parte As String = Trim(Partes(i))
            Dim Encontrado As String = Nothing
            For Each Nombre As String In _CamposOrdena
                If String.Compare(Nombre, Parte, StringComparison.OrdinalIgnoreCase) = 0 Then
                    Encontrado = Nombre
                    Exit For
                End If
            Next
            ' One unknown field rejects the whole list rather than dropping just that field. An
            ' empty item, such as one left by a trailing comma, rejects it too.
            If Encontrado Is Nothing Then
                Return Nothing
            End If
            Partes(i) = Encontrado
        Next
        ' The returned text starts with a space, so it can be appended directly after FROM
        ' DetalleTareaResurtido.
        Return " ORDER BY " & String.Join(",", Partes) & " " & strTipo
    End Function

    ''' <summary>
    ''' Inserts the current property values as a new row. The column list and the VALUES list are
    ''' built in the same order, so the two must be edited together.
    ''' </summary>
    Private Sub _Agrega()
        Dim ClsFunciones As Object
        ' The database object is typed Object. EjecutaDB, Err and ErrorStr are therefore resolved
        ' at run time, and a misspelt member fails only when it executes.
        ClsFunciones = TipoDB("strConnSQL")

        Dim strCadena As String
        strCadena = "INSERT INTO DetalleTareaResurtido("
        strCadena = strCadena & " IDTarea,IDCompania,IDProducto,IDBodega,IDUbicacionDestino,"
        strCadena = strCadena & " IDTipoReposicion,FechaHoraSolicitud,IDEstadoCalidad,"
        strCadena = strCadena & " IDTipoContenedor,IDTipoLote,Lote,CajaXConjunto,UnidadXCaja,"
        strCadena = strCadena & " FechaCaducidad,IDUbicacionOrigen,IDConjunto,Cantidad,"
        strCadena = strCadena & " IDUsuario,IDEquipo,IDEstadoTarea,FechaHoraTraspaso)"
        strCadena = strCadena & " VALUES ('"
        ' IDTarea, IDCompania, IDProducto, IDBodega, IDUbicacionDestino, IDTipoReposicion and
        ' FechaHoraSolicitud are always written. The optional columns that follow use NULL when
        ' their property holds its default.
        strCadena = strCadena & _Escapa(IDTarea) & "',"
        strCadena = strCadena & IDCompania.ToString & ",'"
        strCadena = strCadena & _Escapa(IDProducto) & "',"
        strCadena = strCadena & IDBodega.ToString & ","
        strCadena = strCadena & IDUbicacionDestino.ToString & ","
        strCadena = strCadena & IDTipoReposicion.ToString & ","
        strCadena = strCadena & FormateaFechaHora(FechaHoraSolicitud) & ","
        ' In VB, comparing a string with Nothing is also true for an empty string, so both Nothing
        ' and "" become NULL. Any other value is quoted after _Escapa; for example, Lote = "L'7"
        ' is written as 'L''7'.
        strCadena = strCadena + IIf(IDEstadoCalidad = Nothing, "NULL", "'" & _Escapa(IDEstadoCalidad) & "'") & ","
        ' For numeric optional columns, 0 is the NULL marker, so a real zero cannot be stored in
        ' them. IIf evaluates both branches, so ToString runs even when NULL is chosen.
        strCadena = strCadena & IIf(IDTipoContenedor = 0, "NULL", IDTipoContenedor.ToString) & ","
        strCadena = strCadena + IIf(IDTipoLote = Nothing, "NULL", "'" & _Escapa(IDTipoLote) & "'") & ","
        strCadena = strCadena + IIf(Lote = Nothing, "NULL", "'" & _Escapa(Lote) & "'") & ","
        strCadena = strCadena & IIf(CajaXConjunto = 0, "NULL", CajaXConjunto.ToString) & ","
        ' Doubles go through ToString under the current thread culture, so the decimal separator
        ' in the SQL text follows that culture.
        strCadena = strCadena & IIf(UnidadXCaja = 0, "NULL", UnidadXCaja.ToString) & ","
        ' A DateTime compared with Nothing is compared with its default value, so an unset
        ' FechaCaducidad becomes NULL. IIf still calls FormateaFecha on that default before
        ' choosing.
        strCadena = strCadena & IIf(FechaCaducidad = Nothing, "NULL", FormateaFecha(FechaCaducidad)) & ","
        strCadena = strCadena & IIf(IDUbicacionOrigen = 0, "NULL", IDUbicacionOrigen.ToString) & ","
        strCadena = strCadena + IIf(IDConjunto = Nothing, "NULL", "'" & _Escapa(IDConjunto) & "'") & ","
        strCadena = strCadena & IIf(Cantidad = 0, "NULL", Cantidad.ToString) & ","
        strCadena = strCadena + IIf(IDUsuario = Nothing, "NULL", "'" & _Escapa(IDUsuario) & "'") & ","
        strCadena = strCadena & IIf(IDEquipo = 0, "NULL", IDEquipo.ToString) & ","
        ' IDEstadoTarea has no NULL marker, so an unset status is inserted as 0.
        strCadena = strCadena & IDEstadoTarea.ToString & ","
        strCadena = strCadena & IIf(FechaHoraTraspaso = Nothing, "NULL", FormateaFechaHora(FechaHoraTraspaso)) & ")"

        ' With a command assigned, the insert is passed along with it; otherwise EjecutaDB gets
        ' the SQL alone.
        If _EsTransaccion Then
            ClsFunciones.EjecutaDB(strCadena, Comando)
        Else
            ClsFunciones.EjecutaDB(strCadena)
        End If
        ' Failures are not raised as exceptions here. This call overwrites _Err and _ErrorStr with
        ' the database object's result, so check them after Agrega.
        _Err = ClsFunciones.Err
        _ErrorStr = ClsFunciones.ErrorStr
        strCadena = Nothing
        ClsFunciones = Nothing
    End Sub

    ''' <summary>
    ''' Deletes the row whose IDTarea matches the property; no other property is read.
    ''' </summary>
    Private Sub _Elimina()
        Dim ClsFunciones As Object
        ClsFunciones = TipoDB("strConnSQL")

        Dim strCadena As String
        strCadena = "DELETE FROM DetalleTareaResurtido"
        strCadena = strCadena & " WHERE IDTarea = '" & _Escapa(IDTarea) & "'"

        If _EsTransaccion Then
            ClsFunciones.EjecutaDB(strCadena, Comando)
        Else
            ClsFunciones.EjecutaDB(strCadena)
        End If
        _Err = ClsFunciones.Err
        _ErrorStr = ClsFunciones.ErrorStr
        strCadena = Nothing
        ClsFunciones = Nothing
    End Sub

    ''' <summary>
    ''' Chooses one of the bulk deletes built by _CreaCadenaElimina. Each is scoped to IDBodega and
    ''' IDCompania and only removes rows with IDEstadoTarea 4.
    ''' </summary>
    Public Enum TipoElimina
        EliminaTareasNoRequerida = 0
        EliminaTareasSinProducto = 1
        EliminaTareasDeReabasto = 2
    End Enum

    ''' <summary>
    ''' Returns the DELETE text for the chosen bulk removal. The function declares no return type,
    ''' so it returns Object and the caller's String variable receives the converted text.
    ''' </summary>
    Private Function _CreaCadenaElimina(ByVal TipoEliminacion As TipoElimina)
        Dim strCadena As String
        Select Case TipoEliminacion
            ' Removes status-4 tasks of this IDBodega and IDCompania when two things hold. Their
            ' product has no DetalleTareaSurtido row with status up to 4 in the same IDBodega and
            ' IDCompania, and no ConjuntoTarea row refers to the task.
            Case TipoElimina.EliminaTareasNoRequerida
                strCadena = " delete from DetalleTareaResurtido"
                strCadena = strCadena & " where idbodega = " & IDBodega.ToString
                strCadena = strCadena & " and idcompania = " & IDCompania.ToString
                strCadena = strCadena & " and idestadotarea = 4"
                strCadena = strCadena & " and idproducto not in (select idproducto"
                strCadena = strCadena & " from DetalleTareaSurtido"
                strCadena = strCadena & " where idestadotarea <=4"
                strCadena = strCadena & " and idbodega = " & IDBodega.ToString
                strCadena = strCadena & " and idcompania = " & IDCompania.ToString & ")"
                ' The IS NOT NULL filter matters. In SQL, a NOT IN list that contains a NULL never
                ' evaluates to true, so a single ConjuntoTarea row with a null IDTarea would keep
                ' every row from being deleted.
                strCadena = strCadena & " and IDTarea NOT IN (SELECT IDTarea from ConjuntoTarea where idtarea is not null)"
            ' Removes status-4 tasks whose product appears in no Conjunto row of the same IDBodega
            ' and IDCompania. Only conjuntos not referenced by a ConjuntoTarea of IDTipoTarea 8 or
            ' 9 are counted. This case does not check whether the task itself is in ConjuntoTarea.
            ' strCadena is still Nothing here, and concatenating Nothing in VB yields the text
            ' alone.
            Case TipoElimina.EliminaTareasSinProducto
                strCadena = strCadena & " Delete  from detalletarearesurtido "
                strCadena = strCadena & " where idbodega = " & IDBodega.ToString
                strCadena = strCadena & " and idcompania = " & IDCompania.ToString
                strCadena = strCadena & " and idestadoTarea = 4"
                strCadena = strCadena & " and idproducto not in (select distinct Idproducto "
                strCadena = strCadena & " from conjunto "
                strCadena = strCadena & " where idbodega = " & IDBodega.ToString
                strCadena = strCadena & " and idcompania = " & IDCompania.ToString
                strCadena = strCadena & " and idconjunto not in (select distinct idconjunto"
                strCadena = strCadena & " from conjuntotarea where idtipotarea in (8,9) ))"
            ' Removes every status-4 task of this IDBodega and IDCompania that no ConjuntoTarea
            ' row refers to, whatever its product.
            Case TipoElimina.EliminaTareasDeReabasto
                strCadena = " DELETE FROM DetalleTareaResurtido"
                strCadena = strCadena & " WHERE IDBodega = " & IDBodega.ToString
                strCadena = strCadena & " AND idcompania = " & IDCompania.ToString
                strCadena = strCadena & " AND idestadotarea = 4"
                strCadena = strCadena & " AND IDTarea NOT IN (SELECT IDTarea from ConjuntoTarea where idtarea is not null)"
        End Select

        Return strCadena
    End Function
    ''' <summary>
    ''' Runs the bulk delete chosen by TipoEliminacion through the same command-or-direct path as
    ''' the other statements. It reports through _Err and _ErrorStr.
    ''' </summary>
    Private Sub _Elimina(ByVal TipoEliminacion As TipoElimina)
        Dim ClsFunciones As Object
        ClsFunciones = TipoDB("strConnSQL")

        Dim strCadena As String

        ' The builder depends only on IDBodega and IDCompania, so set both before calling.
        strCadena = _CreaCadenaElimina(TipoEliminacion)

        If _EsTransaccion Then
            ClsFunciones.EjecutaDB(strCadena, Comando)
        Else
            ClsFunciones.EjecutaDB(strCadena)
        End If
        _Err = ClsFunciones.Err
        _ErrorStr = ClsFunciones.ErrorStr
        strCadena = Nothing
        ClsFunciones = Nothing
    End Sub

    ''' <summary>
    ''' Chooses a partial update built by _CreaCadenaModificacion, in contrast to Modifica(), which
    ''' rewrites every column.
    ''' </summary>
    Public Enum TipoModicacion
        Aparta = 0
        Aparta1 = 1
        DesAsociaReabastoUsuario = 2
        ModificaPrioridad = 3
    End Enum
    ''' <summary>
    ''' Rewrites every column of the row identified by IDTarea from the current properties. Load the
    ''' row with SeleccionaProceso first when only some values should change; otherwise unset
    ''' properties overwrite stored data with NULL or 0.
    ''' </summary>
    Private Sub _Modifica()
        Dim ClsFunciones As Object
        ClsFunciones = TipoDB("strConnSQL")

        Dim strCadena As String
        strCadena = "UPDATE DetalleTareaResurtido SET "
        strCadena = strCadena & " IDCompania = " & IDCompania.ToString & ","
        strCadena = strCadena & " IDProducto = '" & _Escapa(IDProducto) & "',"
        strCadena = strCadena & " IDBodega = " & IDBodega.ToString & ","
        strCadena = strCadena & " IDUbicacionDestino = " & IDUbicacionDestino.ToString & ","
        strCadena = strCadena & " IDTipoReposicion = " & IDTipoReposicion.ToString & ","
        strCadena = strCadena & " FechaHoraSolicitud = " & FormateaFechaHora(FechaHoraSolicitud) & ","
        ' Optional columns use the same NULL markers as in _Agrega: Nothing or empty strings, 0
        ' numbers and default dates.
        strCadena = strCadena & " IDEstadoCalidad = " & IIf(IDEstadoCalidad = Nothing, "NULL", "'" & _Escapa(IDEstadoCalidad) & "'") & ","
        strCadena = strCadena & " IDTipoContenedor = " & IIf(IDTipoContenedor = 0, "NULL", IDTipoContenedor.ToString) & ","
        strCadena = strCadena & " IDTipoLote = " & IIf(IDTipoLote = Nothing, "NULL", "'" & _Escapa(IDTipoLote) & "'") & ","
        strCadena = strCadena & " Lote = " & IIf(Lote = Nothing, "NULL", "'" & _Escapa(Lote) & "'") & ","
        strCadena = strCadena & " CajaXConjunto = " & IIf(CajaXConjunto = 0, "NULL", CajaXConjunto.ToString) & ","
        strCadena = strCadena & " UnidadXCaja = " & IIf(UnidadXCaja = 0, "NULL", UnidadXCaja.ToString) & ","
        strCadena = strCadena & " FechaCaducidad = " & IIf(FechaCaducidad = Nothing, "NULL", FormateaFecha(FechaCaducidad)) & ","
        strCadena = strCadena & " IDUbicacionOrigen = " & IIf(IDUbicacionOrigen = 0, "NULL", IDUbicacionOrigen.ToString) & ","
        strCadena = strCadena & " IDConjunto = " & IIf(IDConjunto = Nothing, "NULL", "'" & _Escapa(IDConjunto) & "'") & ","
        strCadena = strCadena & " Cantidad = " & IIf(Cantidad = 0, "NULL", Cantidad.ToString) & ","
        strCadena = strCadena & " IDUsuario = " & IIf(IDUsuario = Nothing, "NULL", "'" & _Escapa(IDUsuario) & "'") & ","
        strCadena = strCadena & " IDEquipo = " & IIf(IDEquipo = 0, "NULL", IDEquipo.ToString) & ","
        strCadena = strCadena & " IDEstadoTarea = " & IDEstadoTarea.ToString & ","
        strCadena = strCadena & " FechaHoraTraspaso = " & IIf(FechaHoraTraspaso = Nothing, "NULL", FormateaFechaHora(FechaHoraTraspaso))
        ' The key appears only in the WHERE clause, so an update never changes IDTarea itself.
        strCadena = strCadena & " WHERE IDTarea = '" & _Escapa(IDTarea) & "'"

        If _EsTransaccion Then
            ClsFunciones.EjecutaDB(strCadena, Comando)
        Else
            ClsFunciones.EjecutaDB(strCadena)
        End If
        _Err = ClsFunciones.Err
        _ErrorStr = ClsFunciones.ErrorStr
        strCadena = Nothing
        ClsFunciones = Nothing
    End Sub

    ''' <summary>
    ''' Builds a narrow UPDATE for the chosen TipoMod. Each case appends its own SET list and WHERE
    ''' clause to the shared prefix.
    ''' </summary>
    Private Function _CreaCadenaModificacion(ByVal TipoMod As TipoModicacion) As String
        Dim PathDB = CStr(System.Configuration.ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0))
        Dim strCadena As String = "UPDATE DetalleTareaResurtido SET"

        Select Case TipoMod
            Case TipoModicacion.Aparta
                ' Assigns IDEstadoTarea to itself, so the row selected by IDTarea is updated
                ' without any value changing.
                strCadena = strCadena & " IDEstadoTarea = IDEstadoTarea"
                strCadena = strCadena & " WHERE IDTarea = '" & _Escapa(IDTarea) & "'"
            ' Works by user rather than by task. IDUsuario is cleared on every status-8 row held
            ' by that user, so several rows can change at once; no other property is read.
            Case TipoModicacion.DesAsociaReabastoUsuario
                strCadena = strCadena & " IDUsuario = " & "NULL"
                strCadena = strCadena & " WHERE IDUsuario = '" & _Escapa(IDUsuario) & "'"
                strCadena = strCadena & " AND IDEstadoTarea = 8"
            ' Changes only FechaHoraSolicitud of the row identified by IDTarea.
            Case TipoModicacion.ModificaPrioridad
                strCadena = strCadena & " FechaHoraSolicitud = " & FormateaFechaHora(FechaHoraSolicitud)
                strCadena = strCadena & " WHERE IDTarea = '" & _Escapa(IDTarea) & "'"
        End Select

        Return strCadena
    End Function

    Private Sub _Modifica(ByVal TipoMod As TipoModicacion)
        Dim ClsFunciones As Object
        ClsFunciones = TipoDB("strConnSQL")

        Dim strCadena As String

        strCadena = _CreaCadenaModificacion(TipoMod)

        If _EsTransaccion Then
            ClsFunciones.EjecutaDB(strCadena, Comando)
        Else
            ClsFunciones.EjecutaDB(strCadena)
        End If
        _Err = ClsFunciones.Err
        _ErrorStr = ClsFunciones.ErrorStr
        strCadena = Nothing
        ClsFunciones = Nothing
    End Sub

    ''' <summary>
    ''' Returns every row of the table. The order comes from _CreaOrden when CampoOrdena and
    ''' TipoOrdena are both set and valid, and otherwise is IDBodega, IDCompania, IDTarea.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim ClsFunciones As Object
        ClsFunciones = TipoDB("strConnSQL")
        Dim oDS As DataSet

        Dim strCadena As String
        strCadena = "SELECT IDTarea,IDCompania,IDProducto,IDBodega,IDUbicacionDestino,"
        strCadena = strCadena & " IDTipoReposicion,FechaHoraSolicitud,IDEstadoCalidad,"
        strCadena = strCadena & " IDTipoContenedor,IDTipoLote,Lote,CajaXConjunto,UnidadXCaja,"
        strCadena = strCadena & " FechaCaducidad,IDUbicacionOrigen,IDConjunto,Cantidad,"
        strCadena = strCadena & " IDUsuario,IDEquipo,IDEstadoTarea,FechaHoraTraspaso"
        strCadena = strCadena & " FROM DetalleTareaResurtido"

        ' Or evaluates both sides. If either value is unset, the query uses the default order. A
        ' rejected field list or direction also falls back to that order instead of failing.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strCadena = strCadena & " ORDER BY IDBodega,IDCompania,IDTarea"
        Else
            Dim strOrden As String = _CreaOrden(CStr(CampoOrdena), CStr(TipoOrdena))
            If strOrden Is Nothing Then
                strCadena = strCadena & " ORDER BY IDBodega,IDCompania,IDTarea"
            Else
                strCadena = strCadena & strOrden
            End If
        End If
        ' The DataSet is returned even when the database object reports an error, so check _Err
        ' before reading it.
        If _EsTransaccion Then
            oDS = ClsFunciones.SeleccionaDB(strCadena, "DetalleTareaResurtido", Comando)
        Else
            oDS = ClsFunciones.SeleccionaDB(strCadena, "DetalleTareaResurtido")
        End If

        _Err = ClsFunciones.Err
        _ErrorStr = ClsFunciones.ErrorStr
        strCadena = Nothing
        ClsFunciones = Nothing

        Return oDS
    End Function

    ''' <summary>
    ''' Values after ProductoUbicacion are numbered implicitly 1 to 6. ProductoUbicacion,
    ''' TareasResurtidas and TareasResurtidasContenedor return the table's own columns. The four
    ''' Detalle options return aliased columns joined from other tables.
    ''' </summary>
    Public Enum TipoConsulta
        ProductoUbicacion = 0
        TareasResurtidas
        DetalleTareasReabastecer
        DetalleUbicacionesRebastecer
        DetalleTareasEnReabasto
        DetalleUbicacionesEnReabasto
        TareasResurtidasContenedor
    End Enum

    ''' <summary>
    ''' Lists status-4 tasks of IDBodega and IDCompania with the names from TipoReposicion,
    ''' EstadoTarea and Producto. The inner joins drop tasks whose status, product or
    ''' IDTipoReposicion has no matching row.
    ''' </summary>
    Private Function _CreaCadenaDetalleTareasReabastecer() As String
        Dim strCadena As String

        strCadena = "SELECT DTRS.IDTarea AS Tarea, TR.Nombre AS TipoReposicion, ET.Nombre AS EstadoTarea, DTRS.IDProducto AS IDP, P.Nombre AS Producto, "
        strCadena = strCadena & " DTRS.IDUbicacionDestino AS Ubicacion"
        strCadena = strCadena & " FROM DetalleTareaResurtido AS DTRS INNER JOIN"
        strCadena = strCadena & " EstadoTarea AS ET ON DTRS.IDEstadoTarea = ET.IDEstadoTarea INNER JOIN"
        strCadena = strCadena & " Producto AS P ON DTRS.IDCompania = P.IDCompania AND DTRS.IDProducto = P.IDProducto INNER JOIN"
        strCadena = strCadena & " TipoReposicion AS TR ON DTRS.IDTipoReposicion = TR.IDTipoReposicion"
        strCadena = strCadena & " WHERE DTRS.IDBodega = " & IDBodega.ToString
        strCadena = strCadena & " AND DTRS.IDCompania = " & IDCompania.ToString
        ' IDUbicacionDestino 0 means no destination filter, so leaving it unset lists every
        ' destination.
        If IDUbicacionDestino <> 0 Then
            strCadena = strCadena & " AND DTRS.IDUbicacionDestino = " & IDUbicacionDestino.ToString
        End If
        strCadena = strCadena & " AND DTRS.IDEstadoTarea = 4"
        strCadena = strCadena & " ORDER BY DTRS.IDTarea"

        Return strCadena
    End Function

    ''' <summary>
    ''' Returns one row per destination Ubicacion that holds status-4 tasks, with its Area, Sector,
    ''' TipoUbicacion and UsoUbicacion names. Area and Sector are joined on their full composite
    ''' keys through IDBodega and IDNave. The GROUP BY over every selected column merges several
    ''' tasks at one destination, so three tasks at two destinations give two rows.
    ''' </summary>
    Private Function _CreaCadenaDetalleUbicacionesRebastecer() As String
        Dim strCadena As String

        strCadena = "SELECT DTRS.IDUbicacionDestino AS Ubicacion, U.IDNave AS Nav, U.IDArea AS IDA, A.Nombre AS Area, U.IDSector AS IDS, S.Nombre AS Sector, "
        strCadena = strCadena & " U.IDPasillo AS Pas, U.IDLado AS Lad, U.PosX AS X, U.PosY AS Y, U.IDUsoUbicacion AS IDU, UU.Nombre AS UsoUbicacion, U.IDTipoUbicacion AS IDT, "
        strCadena = strCadena & " TU.Nombre AS TipoUbicacion"
        strCadena = strCadena & " FROM DetalleTareaResurtido AS DTRS INNER JOIN"
        strCadena = strCadena & " Ubicacion AS U ON DTRS.IDBodega = U.IDBodega AND DTRS.IDUbicacionDestino = U.IDUbicacion INNER JOIN"
        strCadena = strCadena & " Area AS A ON U.IDBodega = A.IDBodega AND U.IDNave = A.IDNave AND U.IDArea = A.IDArea INNER JOIN"
        strCadena = strCadena & " Sector AS S ON U.IDBodega = S.IDBodega AND U.IDNave = S.IDNave AND U.IDArea = S.IDArea AND U.IDSector = S.IDSector INNER JOIN"
        strCadena = strCadena & " TipoUbicacion AS TU ON U.IDTipoUbicacion = TU.IDTipoUbicacion INNER JOIN"
        strCadena = strCadena & " UsoUbicacion AS UU ON U.IDUsoUbicacion = UU.IDUsoUbicacion"
        strCadena = strCadena & " WHERE DTRS.IDBodega = " & IDBodega.ToString
        strCadena = strCadena & " AND DTRS.IDCompania = " & IDCompania.ToString
        If IDUbicacionDestino <> 0 Then
            strCadena = strCadena & " AND DTRS.IDUbicacionDestino = " & IDUbicacionDestino.ToString
        End If
        strCadena = strCadena & " AND DTRS.IDEstadoTarea = 4"
        strCadena = strCadena & " GROUP BY DTRS.IDUbicacionDestino,U.IDNave,U.IDArea,A.Nombre,U.IDSector,S.Nombre,"
        strCadena = strCadena & " U.IDPasillo,U.IDLado,U.PosX,U.PosY,U.IDUsoUbicacion,UU.Nombre,U.IDTipoUbicacion,TU.Nombre"
        strCadena = strCadena & " ORDER BY DTRS.IDUbicacionDestino"

        Return strCadena
    End Function

    ''' <summary>
    ''' Same as _CreaCadenaDetalleTareasReabastecer but for IDEstadoTarea 5. Here the destination
    ''' column keeps its own name, IDUbicacionDestino, instead of the alias Ubicacion.
    ''' </summary>
    Private Function _CreaCadenaDetalleTareasEnReabasto() As String
        Dim strCadena As String

        strCadena = "SELECT  DTRS.IDTarea AS Tarea, TR.Nombre AS TipoReposicion, ET.Nombre AS EstadoTarea, DTRS.IDProducto AS IDP, P.Nombre AS Producto, "
        strCadena = strCadena & " DTRS.IDUbicacionDestino"
        strCadena = strCadena & " FROM DetalleTareaResurtido AS DTRS INNER JOIN"
        strCadena = strCadena & " EstadoTarea AS ET ON DTRS.IDEstadoTarea = ET.IDEstadoTarea INNER JOIN"
        strCadena = strCadena & " Producto AS P ON DTRS.IDCompania = P.IDCompania AND DTRS.IDProducto = P.IDProducto INNER JOIN"
        strCadena = strCadena & " TipoReposicion AS TR ON DTRS.IDTipoReposicion = TR.IDTipoReposicion"
        strCadena = strCadena & " WHERE DTRS.IDBodega = " & IDBodega.ToString
        strCadena = strCadena & " AND DTRS.IDCompania = " & IDCompania.ToString
        If IDUbicacionDestino <> 0 Then
            strCadena = strCadena & " AND DTRS.IDUbicacionDestino = " & IDUbicacionDestino.ToString
        End If
        strCadena = strCadena & " AND DTRS.IDEstadoTarea = 5"
        strCadena = strCadena & " ORDER BY DTRS.IDTarea"

        Return strCadena
    End Function

    ''' <summary>
    ''' Same as _CreaCadenaDetalleUbicacionesRebastecer; the two texts differ only in the status
    ''' value 5.
    ''' </summary>
    Private Function _CreaCadenaDetalleUbicacionesEnReabasto() As String
        Dim strCadena As String

        strCadena = "SELECT DTRS.IDUbicacionDestino AS Ubicacion, U.IDNave AS Nav, U.IDArea AS IDA, A.Nombre AS Area, U.IDSector AS IDS, S.Nombre AS Sector, "
        strCadena = strCadena & " U.IDPasillo AS Pas, U.IDLado AS Lad, U.PosX AS X, U.PosY AS Y, U.IDUsoUbicacion AS IDU, UU.Nombre AS UsoUbicacion, U.IDTipoUbicacion AS IDT, "
        strCadena = strCadena & " TU.Nombre AS TipoUbicacion"
        strCadena = strCadena & " FROM DetalleTareaResurtido AS DTRS INNER JOIN"
        strCadena = strCadena & " Ubicacion AS U ON DTRS.IDBodega = U.IDBodega AND DTRS.IDUbicacionDestino = U.IDUbicacion INNER JOIN"
        strCadena = strCadena & " Area AS A ON U.IDBodega = A.IDBodega AND U.IDNave = A.IDNave AND U.IDArea = A.IDArea INNER JOIN"
        strCadena = strCadena & " Sector AS S ON U.IDBodega = S.IDBodega AND U.IDNave = S.IDNave AND U.IDArea = S.IDArea AND U.IDSector = S.IDSector INNER JOIN"
        strCadena = strCadena & " TipoUbicacion AS TU ON U.IDTipoUbicacion = TU.IDTipoUbicacion INNER JOIN"
        strCadena = strCadena & " UsoUbicacion AS UU ON U.IDUsoUbicacion = UU.IDUsoUbicacion"
        strCadena = strCadena & " WHERE DTRS.IDBodega = " & IDBodega.ToString
        strCadena = strCadena & " AND DTRS.IDCompania = " & IDCompania.ToString
        If IDUbicacionDestino <> 0 Then
            strCadena = strCadena & " AND DTRS.IDUbicacionDestino = " & IDUbicacionDestino.ToString
        End If
        strCadena = strCadena & " AND DTRS.IDEstadoTarea = 5"
        strCadena = strCadena & " GROUP BY DTRS.IDUbicacionDestino,U.IDNave,U.IDArea,A.Nombre,U.IDSector,S.Nombre,"
        strCadena = strCadena & " U.IDPasillo,U.IDLado,U.PosX,U.PosY,U.IDUsoUbicacion,UU.Nombre,U.IDTipoUbicacion,TU.Nombre"
        strCadena = strCadena & " ORDER BY DTRS.IDUbicacionDestino"

        Return strCadena
    End Function

    ''' <summary>
    ''' Finds status-8 tasks that no user holds and that belong, through ConjuntoTarea, to a
    ''' Conjunto whose IDContenedor matches the property. Results come newest FechaHoraTraspaso
    ''' first. A task linked to several matching Conjunto rows appears once per link because of the
    ''' inner joins.
    ''' </summary>
    Private Function _CreaCadenaTareasResurtidasContenedor() As String
        Dim strCadena As String

        strCadena = "SELECT DTR.IDTarea, DTR.IDCompania, DTR.IDProducto, DTR.IDBodega, DTR.IDUbicacionDestino, DTR.IDTipoReposicion, DTR.FechaHoraSolicitud, " & _
                    " DTR.IDEstadoCalidad, DTR.IDTipoContenedor, DTR.IDTipoLote, DTR.Lote, DTR.CajaXConjunto, DTR.UnidadXCaja, DTR.FechaCaducidad, DTR.IDUbicacionOrigen, " & _
                    " DTR.IDConjunto, DTR.Cantidad, DTR.IDUsuario, DTR.IDEquipo, DTR.IDEstadoTarea, DTR.FechaHoraTraspaso" & _
                    " FROM DetalleTareaResurtido AS DTR INNER JOIN" & _
                    " ConjuntoTarea AS CT ON DTR.IDTarea = CT.IDTarea INNER JOIN" & _
                    " Conjunto AS C ON CT.IDConjunto = C.IDConjunto" & _
                    " WHERE DTR.IDEstadoTarea = 8" & _
                    " AND   DTR.IDUsuario IS NULL" & _
                    " AND   C.IDContenedor = '" & _Escapa(IDContenedor) & "'" & _
                    " ORDER BY DTR.FechaHoraTraspaso DESC"

        Return strCadena
    End Function

    ''' <summary>
    ''' Maps each TipoConsulta to its SELECT text. Only the properties named in the chosen text's
    ''' filters need to be set.
    ''' </summary>
    Private Function _CreaCadenaConsulta(ByVal OpcionConsulta As TipoConsulta) As String
        Dim PathDB = CStr(System.Configuration.ConfigurationSettings.AppSettings.GetValues("strDB").GetValue(0))
        Dim strCadena As String
        Select Case OpcionConsulta
            Case TipoConsulta.ProductoUbicacion
                strCadena = "SELECT IDTarea,IDCompania,IDProducto,IDBodega,IDUbicacionDestino,"
                strCadena = strCadena & " IDTipoReposicion,FechaHoraSolicitud,IDEstadoCalidad,"
                strCadena = strCadena & " IDTipoContenedor,IDTipoLote,Lote,CajaXConjunto,UnidadXCaja,"
                strCadena = strCadena & " FechaCaducidad,IDUbicacionOrigen,IDConjunto,Cantidad,"
                strCadena = strCadena & " IDUsuario,IDEquipo,IDEstadoTarea,FechaHoraTraspaso"
                strCadena = strCadena & " FROM DetalleTareaResurtido"
                ' ProductoUbicacion needs IDBodega, IDUbicacionDestino, IDCompania and IDProducto.
                ' It has no ORDER BY, so with several matches the row SeleccionaProceso loads
                ' depends on the database's return order.
                strCadena = strCadena & " WHERE IDBodega = " & IDBodega.ToString
                strCadena = strCadena & " AND IDUbicacionDestino = " & IDUbicacionDestino.ToString
                strCadena = strCadena & " AND IDCompania = " & IDCompania.ToString
                strCadena = strCadena & " AND IDProducto = '" & _Escapa(IDProducto) & "'"
            Case TipoConsulta.TareasResurtidas
                strCadena = "SELECT IDTarea,IDCompania,IDProducto,IDBodega,IDUbicacionDestino,"
                strCadena = strCadena & " IDTipoReposicion,FechaHoraSolicitud,IDEstadoCalidad,"
                strCadena = strCadena & " IDTipoContenedor,IDTipoLote,Lote,CajaXConjunto,UnidadXCaja,"
                strCadena = strCadena & " FechaCaducidad,IDUbicacionOrigen,IDConjunto,Cantidad,"
                strCadena = strCadena & " IDUsuario,IDEquipo,IDEstadoTarea,FechaHoraTraspaso"
                strCadena = strCadena & " FROM DetalleTareaResurtido"
                ' Returns the status-8 rows held by IDUsuario, newest FechaHoraTraspaso first, so
                ' the first row is the most recent one.
                strCadena = strCadena & " WHERE IDEstadoTarea = 8 "
                strCadena = strCadena & " AND IDUsuario = '" & _Escapa(IDUsuario) & "'"
                strCadena = strCadena & " ORDER BY FechaHoraTraspaso DESC"
            Case TipoConsulta.DetalleTareasReabastecer
                strCadena = _CreaCadenaDetalleTareasReabastecer()
            Case TipoConsulta.DetalleUbicacionesRebastecer
                strCadena = _CreaCadenaDetalleUbicacionesRebastecer()
            Case TipoConsulta.DetalleTareasEnReabasto
                strCadena = _CreaCadenaDetalleTareasEnReabasto()
            Case TipoConsulta.DetalleUbicacionesEnReabasto
                strCadena = _CreaCadenaDetalleUbicacionesEnReabasto()
            Case TipoConsulta.TareasResurtidasContenedor
                strCadena = _CreaCadenaTareasResurtidasContenedor()
        End Select

        Return strCadena
    End Function

    ''' <summary>
    ''' Runs the query chosen by OpcionConsulta and returns its DataSet unchanged; _Err reports any
    ''' failure.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Dim ClsFunciones As Object
        ClsFunciones = TipoDB("strConnSQL")
        Dim oDS As DataSet

        Dim strCadena As String
        strCadena = _CreaCadenaConsulta(OpcionConsulta)
        If _EsTransaccion Then
            oDS = ClsFunciones.SeleccionaDB(strCadena, "DetalleTareaResurtido", Comando)
        Else
            oDS = ClsFunciones.SeleccionaDB(strCadena, "DetalleTareaResurtido")
        End If

        _Err = ClsFunciones.Err
        _ErrorStr = ClsFunciones.ErrorStr
        strCadena = Nothing
        ClsFunciones = Nothing

        Return oDS
    End Function

    ''' <summary>
    ''' Reads the row whose IDTarea equals the property, with the same column list as _Selecciona.
    ''' An empty table in the result means no such task.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim ClsFunciones As Object
        ClsFunciones = TipoDB("strConnSQL")
        Dim oDS As DataSet

        Dim strCadena As String
        strCadena = "SELECT IDTarea,IDCompania,IDProducto,IDBodega,IDUbicacionDestino,"
        strCadena = strCadena & " IDTipoReposicion,FechaHoraSolicitud,IDEstadoCalidad,"
        strCadena = strCadena & " IDTipoContenedor,IDTipoLote,Lote,CajaXConjunto,UnidadXCaja,"
        strCadena = strCadena & " FechaCaducidad,IDUbicacionOrigen,IDConjunto,Cantidad,"
        strCadena = strCadena & " IDUsuario,IDEquipo,IDEstadoTarea,FechaHoraTraspaso"
        strCadena = strCadena & " FROM DetalleTareaResurtido"
        strCadena = strCadena & " WHERE IDTarea = '" & _Escapa(IDTarea) & "'"
        If _EsTransaccion Then
            oDS = ClsFunciones.SeleccionaDB(strCadena, "DetalleTareaResurtido", Comando)
        Else
            oDS = ClsFunciones.SeleccionaDB(strCadena, "DetalleTareaResurtido")
        End If

        _Err = ClsFunciones.Err
        _ErrorStr = ClsFunciones.ErrorStr
        strCadena = Nothing
        ClsFunciones = Nothing

        Return oDS
    End Function

    ''' <summary>
    ''' Loads the row for IDTarea into the properties. NULL columns become Nothing, which a numeric
    ''' property reads as 0, a string as Nothing and a DateTime as its default. Those are the same
    ''' markers _Agrega and _Modifica turn back into NULL. If no row matches, _Err is set True and
    ''' the message ends with the IDTarea searched.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim dsD As DataSet
        Dim dtD As DataTable

        dsD = _SeleccionaLlave()

        If Not _Err Then
            dtD = dsD.Tables(0)
            If dtD.Rows.Count > 0 Then
                IDTarea = dtD.Rows(0).Item("IDTarea")
                IDCompania = dtD.Rows(0).Item("IDCompania")
                IDProducto = dtD.Rows(0).Item("IDProducto")
                IDBodega = dtD.Rows(0).Item("IDBodega")
                IDUbicacionDestino = dtD.Rows(0).Item("IDUbicacionDestino")
                IDTipoReposicion = dtD.Rows(0).Item("IDTipoReposicion")
                ' The first seven columns are assigned without a NULL check, so a NULL stored in
                ' one of them raises a conversion error instead of setting _Err.
                FechaHoraSolicitud = dtD.Rows(0).Item("FechaHoraSolicitud")
                IDEstadoCalidad = IIf((dtD.Rows(0).IsNull("IDEstadoCalidad")), Nothing, dtD.Rows(0).Item("IDEstadoCalidad"))
                IDTipoContenedor = IIf((dtD.Rows(0).IsNull("IDTipoContenedor")), Nothing, dtD.Rows(0).Item("IDTipoContenedor"))
                IDTipoLote = IIf((dtD.Rows(0).IsNull("IDTipoLote")), Nothing, dtD.Rows(0).Item("IDTipoLote"))
                Lote = IIf((dtD.Rows(0).IsNull("Lote")), Nothing, dtD.Rows(0).Item("Lote"))
                CajaXConjunto = IIf((dtD.Rows(0).IsNull("CajaXConjunto")), Nothing, dtD.Rows(0).Item("CajaXConjunto"))
                ' Going through the UnidadXCaja and Cantidad setters re-applies the nDECIMALES
                ' rounding to the loaded values.
                UnidadXCaja = IIf((dtD.Rows(0).IsNull("UnidadXCaja")), Nothing, dtD.Rows(0).Item("UnidadXCaja"))
                FechaCaducidad = IIf((dtD.Rows(0).IsNull("FechaCaducidad")), Nothing, dtD.Rows(0).Item("FechaCaducidad"))
                IDUbicacionOrigen = IIf((dtD.Rows(0).IsNull("IDUbicacionOrigen")), Nothing, dtD.Rows(0).Item("IDUbicacionOrigen"))
                IDConjunto = IIf((dtD.Rows(0).IsNull("IDConjunto")), Nothing, dtD.Rows(0).Item("IDConjunto"))
                Cantidad = IIf((dtD.Rows(0).IsNull("Cantidad")), Nothing, dtD.Rows(0).Item("Cantidad"))
                IDUsuario = IIf((dtD.Rows(0).IsNull("IDUsuario")), Nothing, dtD.Rows(0).Item("IDUsuario"))
                IDEquipo = IIf((dtD.Rows(0).IsNull("IDEquipo")), Nothing, dtD.Rows(0).Item("IDEquipo"))
                IDEstadoTarea = IIf((dtD.Rows(0).IsNull("IDEstadoTarea")), Nothing, dtD.Rows(0).Item("IDEstadoTarea"))
                FechaHoraTraspaso = IIf((dtD.Rows(0).IsNull("FechaHoraTraspaso")), Nothing, dtD.Rows(0).Item("FechaHoraTraspaso"))
            Else
                ' An empty result is reported through _Err rather than an exception, and the
                ' properties keep their previous values.
                _Err = True
                _ErrorStr = "Falta información en la entidad DetalleTareaResurtido para IDTarea "
                _ErrorStr += IDTarea
            End If
        End If
        ' Both objects are released whether or not the load succeeded; the properties keep the
        ' copied values.
        If Not dsD Is Nothing Then
            dsD.Dispose()
            dsD = Nothing
        End If
        If Not dtD Is Nothing Then
            dtD.Dispose()
            dtD = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Loads the first row of the chosen query, the same way as SeleccionaProceso(). Only
    ''' ProductoUbicacion, TareasResurtidas and TareasResurtidasContenedor return every column read
    ''' below. The Detalle options lack columns such as IDCompania, so reading them here fails.
    ''' </summary>
    Private Sub _SeleccionaProceso(ByVal OpcionConsulta As TipoConsulta)
        Dim dsD As DataSet
        Dim dtD As DataTable

        dsD = _Selecciona(OpcionConsulta)

        If Not _Err Then
            dtD = dsD.Tables(0)
            If dtD.Rows.Count > 0 Then
                ' With TareasResurtidas or TareasResurtidasContenedor, the first row has the
                ' latest FechaHoraTraspaso because of their ORDER BY.
                IDTarea = dtD.Rows(0).Item("IDTarea")
                IDCompania = dtD.Rows(0).Item("IDCompania")
                IDProducto = dtD.Rows(0).Item("IDProducto")
                IDBodega = dtD.Rows(0).Item("IDBodega")
                IDUbicacionDestino = dtD.Rows(0).Item("IDUbicacionDestino")
                IDTipoReposicion = dtD.Rows(0).Item("IDTipoReposicion")
                FechaHoraSolicitud = dtD.Rows(0).Item("FechaHoraSolicitud")
                IDEstadoCalidad = IIf((dtD.Rows(0).IsNull("IDEstadoCalidad")), Nothing, dtD.Rows(0).Item("IDEstadoCalidad"))
                IDTipoContenedor = IIf((dtD.Rows(0).IsNull("IDTipoContenedor")), Nothing, dtD.Rows(0).Item("IDTipoContenedor"))
                IDTipoLote = IIf((dtD.Rows(0).IsNull("IDTipoLote")), Nothing, dtD.Rows(0).Item("IDTipoLote"))
                Lote = IIf((dtD.Rows(0).IsNull("Lote")), Nothing, dtD.Rows(0).Item("Lote"))
                CajaXConjunto = IIf((dtD.Rows(0).IsNull("CajaXConjunto")), Nothing, dtD.Rows(0).Item("CajaXConjunto"))
                UnidadXCaja = IIf((dtD.Rows(0).IsNull("UnidadXCaja")), Nothing, dtD.Rows(0).Item("UnidadXCaja"))
                FechaCaducidad = IIf((dtD.Rows(0).IsNull("FechaCaducidad")), Nothing, dtD.Rows(0).Item("FechaCaducidad"))
                IDUbicacionOrigen = IIf((dtD.Rows(0).IsNull("IDUbicacionOrigen")), Nothing, dtD.Rows(0).Item("IDUbicacionOrigen"))
                IDConjunto = IIf((dtD.Rows(0).IsNull("IDConjunto")), Nothing, dtD.Rows(0).Item("IDConjunto"))
                Cantidad = IIf((dtD.Rows(0).IsNull("Cantidad")), Nothing, dtD.Rows(0).Item("Cantidad"))
                IDUsuario = IIf((dtD.Rows(0).IsNull("IDUsuario")), Nothing, dtD.Rows(0).Item("IDUsuario"))
                IDEquipo = IIf((dtD.Rows(0).IsNull("IDEquipo")), Nothing, dtD.Rows(0).Item("IDEquipo"))
                IDEstadoTarea = IIf((dtD.Rows(0).IsNull("IDEstadoTarea")), Nothing, dtD.Rows(0).Item("IDEstadoTarea"))
                FechaHoraTraspaso = IIf((dtD.Rows(0).IsNull("FechaHoraTraspaso")), Nothing, dtD.Rows(0).Item("FechaHoraTraspaso"))
            Else
                ' The message names IDTarea even though these queries filter by other properties.
                _Err = True
                _ErrorStr = "Falta información en la entidad DetalleTareaResurtido para IDTarea "
                _ErrorStr += IDTarea
            End If
        End If
        If Not dsD Is Nothing Then
            dsD.Dispose()
            dsD = Nothing
        End If
        If Not dtD Is Nothing Then
            dtD.Dispose()
            dtD = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Returns every property to its default (0, Nothing or the default DateTime) and clears _Err
    ''' and _ErrorStr, so the instance can describe another row. Comando and _EsTransaccion are left
    ''' as they were.
    ''' </summary>
    Private Sub _Reinicia()
        IDTarea = Nothing
        IDCompania = Nothing
        IDProducto = Nothing
        IDBodega = Nothing
        IDUbicacionDestino = Nothing
        IDTipoReposicion = Nothing
        FechaHoraSolicitud = Nothing
        IDEstadoCalidad = Nothing
        IDTipoContenedor = Nothing
        IDTipoLote = Nothing
        Lote = Nothing
        CajaXConjunto = Nothing
        ' Assigning Nothing passes 0 through the rounding setters.
        UnidadXCaja = Nothing
        FechaCaducidad = Nothing
        IDUbicacionOrigen = Nothing
        IDConjunto = Nothing
        Cantidad = Nothing
        IDUsuario = Nothing
        IDEquipo = Nothing
        IDEstadoTarea = Nothing
        FechaHoraTraspaso = Nothing
        _Err = Nothing
        _ErrorStr = Nothing
    End Sub

    ''' <summary>
    ''' Chooses one of four counts, numbered 0 to 3.
    ''' </summary>
    Public Enum OpcionCuenta
        CuentaTareasReabastecer = 0
        CuentaUbicacionesRebastecer
        CuentaTareasEnReabasto
        CuentaUbicacionesEnReabasto
    End Enum

    ''' <summary>
    ''' Counts all status-4 rows of IDBodega and IDCompania, with no destination filter even if
    ''' IDUbicacionDestino is set.
    ''' </summary>
    Private Function _CreaCadenaCuentaTareasReabastecer() As String
        Dim strCadena As String

        strCadena = "SELECT COUNT(*) AS nRegistros FROM DetalleTareaResurtido "
        strCadena = strCadena & " WHERE IDBodega = " & IDBodega.ToString
        strCadena = strCadena & " AND IDCompania = " & IDCompania.ToString
        strCadena = strCadena & " AND IDEstadoTarea = 4"

        Return strCadena
    End Function

    ''' <summary>
    ''' Counts distinct destinations among status-4 rows. Three tasks at destinations 10, 10 and 12
    ''' count as 2 here and as 3 in _CreaCadenaCuentaTareasReabastecer.
    ''' </summary>
    Private Function _CreaCadenaCuentaUbicacionesRebastecer() As String
        Dim strCadena As String

        strCadena = "SELECT COUNT(Distinct IDUbicacionDestino) AS nRegistros FROM DetalleTareaResurtido "
        strCadena = strCadena & " WHERE IDBodega = " & IDBodega.ToString
        strCadena = strCadena & " AND IDCompania = " & IDCompania.ToString
        strCadena = strCadena & " AND IDEstadoTarea = 4"

        Return strCadena
    End Function

    ''' <summary>
    ''' Status-5 counterpart of _CreaCadenaCuentaTareasReabastecer.
    ''' </summary>
    Private Function _CreaCadenaCuentaTareasEnReabasto() As String
        Dim strCadena As String

        strCadena = "SELECT COUNT(*) AS nRegistros FROM DetalleTareaResurtido "
        strCadena = strCadena & " WHERE IDBodega = " & IDBodega.ToString
        strCadena = strCadena & " AND IDCompania = " & IDCompania.ToString
        strCadena = strCadena & " AND IDEstadoTarea = 5"

        Return strCadena
    End Function

    ''' <summary>
    ''' Status-5 counterpart of _CreaCadenaCuentaUbicacionesRebastecer.
    ''' </summary>
    Private Function _CreaCadenaCuentaUbicacionesEnReabasto() As String
        Dim strCadena As String

        strCadena = "SELECT COUNT(Distinct IDUbicacionDestino) AS nRegistros FROM DetalleTareaResurtido "
        strCadena = strCadena & " WHERE IDBodega = " & IDBodega.ToString
        strCadena = strCadena & " AND IDCompania = " & IDCompania.ToString
        strCadena = strCadena & " AND IDEstadoTarea = 5"

        Return strCadena
    End Function

    ''' <summary>
    ''' Dispatches to the count builder for OpcionCuenta. The cases name the enum through the class,
    ''' which keeps them apart from the parameter of the same name.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta) As String
        Dim strCadena As String

        Select Case OpcionCuenta
            Case DetalleTareaResurtido_Class.OpcionCuenta.CuentaTareasReabastecer
                strCadena = _CreaCadenaCuentaTareasReabastecer()
            Case DetalleTareaResurtido_Class.OpcionCuenta.CuentaUbicacionesRebastecer
                strCadena = _CreaCadenaCuentaUbicacionesRebastecer()
            Case DetalleTareaResurtido_Class.OpcionCuenta.CuentaTareasEnReabasto
                strCadena = _CreaCadenaCuentaTareasEnReabasto()
            Case DetalleTareaResurtido_Class.OpcionCuenta.CuentaUbicacionesEnReabasto
                strCadena = _CreaCadenaCuentaUbicacionesEnReabasto()
        End Select

        Return strCadena
    End Function

    ''' <summary>
    ''' Runs the chosen COUNT and returns the nRegistros of its single row. It returns 0 when the
    ''' result has no row or the value is NULL. The count is held in an Integer and widened to
    ''' Double on return.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim ClsFunciones As Object
        Dim oDS As DataSet
        Dim strCadena As String
        Dim oDT As DataTable
        Dim nCantidad As Integer = 0

        ClsFunciones = TipoDB("strConnSQL")

        CadenaOuter()

        ' strCadena is still Nothing here, so the text sent is exactly the count query returned by
        ' _CreaCuentaCondicion.
        strCadena = strCadena & _CreaCuentaCondicion(OpcionCuenta)

        If _EsTransaccion Then
            oDS = ClsFunciones.SeleccionaDB(strCadena, "DetalleTareaReSurtido", Comando)
        Else
            oDS = ClsFunciones.SeleccionaDB(strCadena, "DetalleTareaResurtido")
        End If
        ' Here _Err and _ErrorStr are written only when the query fails, so after a successful
        ' count they keep whatever an earlier call left.
        If Not ClsFunciones.err Then
            oDT = oDS.Tables(0)
            If oDT.Rows.Count > 0 Then
                ' IIf returns Nothing for a NULL count, which converts to 0 in the Integer.
                nCantidad = IIf((oDT.Rows(0).IsNull("nRegistros")), Nothing, oDT.Rows(0).Item("nRegistros"))
            End If
        Else
            _Err = ClsFunciones.Err
            _ErrorStr = ClsFunciones.ErrorStr
        End If
        strCadena = Nothing
        ClsFunciones = Nothing
        If Not oDS Is Nothing Then
            oDS.Dispose()
            oDS = Nothing
        End If
        If Not oDT Is Nothing Then
            oDT.Dispose()
            oDT = Nothing
        End If

        Return nCantidad
    End Function

    ''' <summary>
    ''' The public members below only forward to the private implementations, so each private
    ''' method's behaviour and error reporting apply unchanged.
    ''' </summary>
    Public Sub Agrega()
        _Agrega()
    End Sub

    ''' <summary>
    ''' Elimina(TipoEliminacion) can remove many rows at once, whereas Elimina() removes one task by
    ''' IDTarea.
    ''' </summary>
    Public Sub Elimina(ByVal TipoEliminacion As TipoElimina)
        _Elimina(TipoEliminacion)
    End Sub

    Public Sub Elimina()
        _Elimina()
    End Sub

    ''' <summary>
    ''' Modifica(TipoMod) touches only the columns its option names; Modifica() rewrites them all.
    ''' </summary>
    Public Sub Modifica(ByVal TipoMod As TipoModicacion)
        _Modifica(TipoMod)
    End Sub

    Public Sub Modifica()
        _Modifica()
    End Sub

    Public Function Selecciona() As DataSet
        Selecciona = _Selecciona()
    End Function

    Public Function Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Selecciona = _Selecciona(OpcionConsulta)
    End Function

    ''' <summary>
    ''' SeleccionaLlave returns the DataSet, while SeleccionaProceso copies its first row into the
    ''' properties instead.
    ''' </summary>
    Public Function SeleccionaLlave() As DataSet
        SeleccionaLlave = _SeleccionaLlave()
    End Function

    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub
    Public Sub SeleccionaProceso(ByVal OpcionConsulta As TipoConsulta)
        _SeleccionaProceso(OpcionConsulta)
    End Sub

    ''' <summary>
    ''' Delegates to the inherited _ComboBusqueda with the field name "Nombre", passing ddlBusqueda
    ''' on by reference.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("Nombre", ddlBusqueda)
    End Sub

    Public Sub Reinicia()
        _Reinicia()
    End Sub

    ''' <summary>
    ''' Returns the count as a Double, although it is computed as an Integer.
    ''' </summary>
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        CuentaPorCondicion = _CuentaPorCondicion(OpcionCuenta)
    End Function

End Class
