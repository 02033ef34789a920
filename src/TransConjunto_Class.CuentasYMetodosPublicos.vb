' Counts transaction records for the current IDBodega and IDCompania, optionally limited to the
' range FechaHoraInicial to FechaHoraFinal, and exposes the class's public add, delete, modify,
' select and copy operations. A caller picks a count with an OpcionCuenta value.
' CuentaPorCondicion passes it to _CuentaPorCondicion, which asks _CreaCuentaCondicion for the
' matching SQL text, runs it through the object returned by TipoDB and reads the nRegistros
' column. The filter values are read from the instance when the SQL is built, so they must be set
' before counting. The remaining public members pass their arguments straight to the same-named
' underscore members of the class.
Imports System.Data.SqlClient
Imports itextsharp.text
Imports itextsharp.text.pdf
Partial Public Class TransConjunto_Class
    Inherits ConjuntoGenerica_Class

    ''' <summary>
    ''' Each member has an explicit number, so reordering or inserting members does not change the
    ''' integer a caller passes to Selecciona.
    ''' </summary>
    Enum OpcionConsulta
        MovimientoTransaccion = 0
        MovimientoDetalleTransaccion = 1
        MovimientoTransaccionHistorico = 2
        MovimientoDetalleTransaccionHistorico = 3
        Kardex = 4
        TipoTransaccionAgrupadoUsuario = 5
        TipoTransaccionAgrupadoUsuarioPorIngreso = 6
        TipoTransaccionAgrupadoUsuarioPorMovtoInterno = 7
        TipoTransaccionAgrupadoUsuarioPorSalida = 8
        TipoTransaccionAgrupadoUsuarioIMS = 9
        PorUsuarioTipoTransaccion = 10
        PorUsuarioTipoTransaccionTH = 11
        UsuarioAgrupadoPorIngreso = 12
        UsuarioAgrupadoPorMovtoInterno = 13
        UsuarioAgrupadoPorSalida = 14
        UsuarioAgrupadoIMS = 15
        ConjuntosPorEmbarque = 16
        ContenedoresPorEmbarque = 17
    End Enum
    ''' <summary>
    ''' Each member selects exactly one builder in _CreaCuentaCondicion; a member without a matching
    ''' Case there produces an empty SQL string.
    ''' </summary>
    Enum OpcionCuenta
        CuentaPorLlave = 0
        CuentaTotalXTipoTransConjunto = 1
        CuentaPorTipoTransaccion = 2
        CuentaUsuarioPorTipoTransaccion = 3
        CuentaTipoTransaccionIngreso = 4
        CuentaUsuarioPorIngreso = 5
        CuentaTipoTransaccionMovtoInterno = 6
        CuentaUsuarioPorMovtoInterno = 7
        CuentaTipoTransaccionSalida = 8
        CuentaUsuarioPorSalida = 9
        CuentaTipoTransaccionIMS = 10
        CuentaUsuarioPorIMS = 11
    End Enum
    Private Enum TipoBusqueda
        IDConjunto = 0
        IDBodega = 1
        IDCompania = 2
    End Enum

    ''' <summary>
    ''' Counts the rows of the listed transaction types in both TransConjunto and HistTransConjunto,
    ''' then adds the two counts with an outer SUM; for example, 5 current rows and 3 historical
    ''' rows give 8.
    ''' </summary>
    Private Function _CreaCadenaCuentaTipoTransaccionIMS() As String
        _CreaCadenaCuentaTipoTransaccionIMS = ""
        _CreaCadenaCuentaTipoTransaccionIMS = _CreaCadenaCuentaTipoTransaccionIMS & "SELECT SUM(nRegistros) as nRegistros FROM ("
        _CreaCadenaCuentaTipoTransaccionIMS = _CreaCadenaCuentaTipoTransaccionIMS & "SELECT Count(*) as nRegistros"
        _CreaCadenaCuentaTipoTransaccionIMS = _CreaCadenaCuentaTipoTransaccionIMS & " FROM TransConjunto"
        _CreaCadenaCuentaTipoTransaccionIMS = _CreaCadenaCuentaTipoTransaccionIMS & " WHERE IDBodega = " & IDBodega.ToString
        _CreaCadenaCuentaTipoTransaccionIMS = _CreaCadenaCuentaTipoTransaccionIMS & " AND IDCompania = " & IDCompania.ToString
        ' The three IN lists are joined by OR inside one parenthesised condition, so the AND
        ' filters on warehouse, company and dates apply to all of them; type 21 appears in two
        ' lists but is still counted once per row because this is only a filter.
        _CreaCadenaCuentaTipoTransaccionIMS = _CreaCadenaCuentaTipoTransaccionIMS & " AND (IDTipoTransaccion IN (1,2,3,4,21,41)"
        _CreaCadenaCuentaTipoTransaccionIMS = _CreaCadenaCuentaTipoTransaccionIMS & " OR IDTipoTransaccion IN (8,9,10,11,12,13,14,15,20,21)"
        _CreaCadenaCuentaTipoTransaccionIMS = _CreaCadenaCuentaTipoTransaccionIMS & " OR IDTipoTransaccion IN (5,6,7))"
        ' A Date literal with only a time is the default Date value, so an unset bound adds no
        ' condition; both bounds are inclusive.
        If FechaHoraInicial <> #12:00:00 AM# Then
            _CreaCadenaCuentaTipoTransaccionIMS = _CreaCadenaCuentaTipoTransaccionIMS & " AND FechaHora >= " & FormateaFechaHora(FechaHoraInicial)
        End If
        If FechaHoraFinal <> #12:00:00 AM# Then
            _CreaCadenaCuentaTipoTransaccionIMS = _CreaCadenaCuentaTipoTransaccionIMS & " AND FechaHora <= " & FormateaFechaHora(FechaHoraFinal)
        End If
        ' UNION ALL keeps both count rows even when they are equal; plain UNION would turn counts
        ' of 4 and 4 into a single row and the SUM would give 4 instead of 8.
        _CreaCadenaCuentaTipoTransaccionIMS = _CreaCadenaCuentaTipoTransaccionIMS & " UNION ALL "
        _CreaCadenaCuentaTipoTransaccionIMS = _CreaCadenaCuentaTipoTransaccionIMS & "SELECT Count(*) as nRegistros"
        _CreaCadenaCuentaTipoTransaccionIMS = _CreaCadenaCuentaTipoTransaccionIMS & " FROM HistTransConjunto"
        _CreaCadenaCuentaTipoTransaccionIMS = _CreaCadenaCuentaTipoTransaccionIMS & " WHERE IDBodega = " & IDBodega.ToString
        _CreaCadenaCuentaTipoTransaccionIMS = _CreaCadenaCuentaTipoTransaccionIMS & " AND IDCompania = " & IDCompania.ToString
        _CreaCadenaCuentaTipoTransaccionIMS = _CreaCadenaCuentaTipoTransaccionIMS & " AND (IDTipoTransaccion IN (1,2,3,4,21,41)"
        _CreaCadenaCuentaTipoTransaccionIMS = _CreaCadenaCuentaTipoTransaccionIMS & " OR IDTipoTransaccion IN (8,9,10,11,12,13,14,15,20,21)"
        _CreaCadenaCuentaTipoTransaccionIMS = _CreaCadenaCuentaTipoTransaccionIMS & " OR IDTipoTransaccion IN (5,6,7))"
        ' These conditions repeat the first half for the historical table, so a change to the
        ' filters must be made in both halves to keep the two counts comparable.
        If FechaHoraInicial <> #12:00:00 AM# Then
            _CreaCadenaCuentaTipoTransaccionIMS = _CreaCadenaCuentaTipoTransaccionIMS & " AND FechaHora >= " & FormateaFechaHora(FechaHoraInicial)
        End If
        If FechaHoraFinal <> #12:00:00 AM# Then
            _CreaCadenaCuentaTipoTransaccionIMS = _CreaCadenaCuentaTipoTransaccionIMS & " AND FechaHora <= " & FormateaFechaHora(FechaHoraFinal)
        End If
        _CreaCadenaCuentaTipoTransaccionIMS = _CreaCadenaCuentaTipoTransaccionIMS & ") AS Transacciones"
    End Function

    ''' <summary>
    ''' Returns the number of distinct users with any of these transaction types across both tables.
    ''' Per-user counts from each table are combined, regrouped by IDUsuario so each user gives one
    ''' row, and those rows are counted; for example, user 7 in both tables plus user 9 only in
    ''' history gives 3 combined rows, 2 regrouped rows and a result of 2.
    ''' </summary>
    Private Function _CreaCadenaCuentaUsuarioPorIMS() As String
        _CreaCadenaCuentaUsuarioPorIMS = "SELECT Count(nRegistros) as nRegistros FROM ("
        _CreaCadenaCuentaUsuarioPorIMS = _CreaCadenaCuentaUsuarioPorIMS & "SELECT Count(*) as nRegistros FROM ("
        _CreaCadenaCuentaUsuarioPorIMS = _CreaCadenaCuentaUsuarioPorIMS & "SELECT IDUsuario, Count(*) as nRegistros"
        _CreaCadenaCuentaUsuarioPorIMS = _CreaCadenaCuentaUsuarioPorIMS & " FROM TransConjunto"
        _CreaCadenaCuentaUsuarioPorIMS = _CreaCadenaCuentaUsuarioPorIMS & " WHERE IDBodega = " & IDBodega.ToString
        _CreaCadenaCuentaUsuarioPorIMS = _CreaCadenaCuentaUsuarioPorIMS & " AND IDCompania = " & IDCompania.ToString
        _CreaCadenaCuentaUsuarioPorIMS = _CreaCadenaCuentaUsuarioPorIMS & " AND (IDTipoTransaccion IN (1,2,3,4,21,41)"
        _CreaCadenaCuentaUsuarioPorIMS = _CreaCadenaCuentaUsuarioPorIMS & " OR IDTipoTransaccion IN (8,9,10,11,12,13,14,15,20,21)"
        _CreaCadenaCuentaUsuarioPorIMS = _CreaCadenaCuentaUsuarioPorIMS & " OR IDTipoTransaccion IN (5,6,7))"
        If FechaHoraInicial <> #12:00:00 AM# Then
            _CreaCadenaCuentaUsuarioPorIMS = _CreaCadenaCuentaUsuarioPorIMS & " AND FechaHora >= " & FormateaFechaHora(FechaHoraInicial)
        End If
        If FechaHoraFinal <> #12:00:00 AM# Then
            _CreaCadenaCuentaUsuarioPorIMS = _CreaCadenaCuentaUsuarioPorIMS & " AND FechaHora <= " & FormateaFechaHora(FechaHoraFinal)
        End If
        _CreaCadenaCuentaUsuarioPorIMS = _CreaCadenaCuentaUsuarioPorIMS & " GROUP BY IDUsuario"
        _CreaCadenaCuentaUsuarioPorIMS = _CreaCadenaCuentaUsuarioPorIMS & " UNION ALL "
        _CreaCadenaCuentaUsuarioPorIMS = _CreaCadenaCuentaUsuarioPorIMS & "SELECT IDUsuario, Count(*) as nRegistros"
        _CreaCadenaCuentaUsuarioPorIMS = _CreaCadenaCuentaUsuarioPorIMS & " FROM HistTransConjunto"
        _CreaCadenaCuentaUsuarioPorIMS = _CreaCadenaCuentaUsuarioPorIMS & " WHERE IDBodega = " & IDBodega.ToString
        _CreaCadenaCuentaUsuarioPorIMS = _CreaCadenaCuentaUsuarioPorIMS & " AND IDCompania = " & IDCompania.ToString
        _CreaCadenaCuentaUsuarioPorIMS = _CreaCadenaCuentaUsuarioPorIMS & " AND (IDTipoTransaccion IN (1,2,3,4,21,41)"
        _CreaCadenaCuentaUsuarioPorIMS = _CreaCadenaCuentaUsuarioPorIMS & " OR IDTipoTransaccion IN (8,9,10,11,12,13,14,15,20,21)"
        _CreaCadenaCuentaUsuarioPorIMS = _CreaCadenaCuentaUsuarioPorIMS & " OR IDTipoTransaccion IN (5,6,7))"
        If FechaHoraInicial <> #12:00:00 AM# Then
            _CreaCadenaCuentaUsuarioPorIMS = _CreaCadenaCuentaUsuarioPorIMS & " AND FechaHora >= " & FormateaFechaHora(FechaHoraInicial)
        End If
        If FechaHoraFinal <> #12:00:00 AM# Then
            _CreaCadenaCuentaUsuarioPorIMS = _CreaCadenaCuentaUsuarioPorIMS & " AND FechaHora <= " & FormateaFechaHora(FechaHoraFinal)
        End If
        ' This second GROUP BY merges a user who appears in both the current and the historical
        ' table, so that user is not counted twice.
        _CreaCadenaCuentaUsuarioPorIMS = _CreaCadenaCuentaUsuarioPorIMS & " GROUP BY IDUsuario) AS Usu GROUP BY IDUsuario"
        _CreaCadenaCuentaUsuarioPorIMS = _CreaCadenaCuentaUsuarioPorIMS & " ) AS Usuarios"

    End Function

    ''' <summary>
    ''' Maps the requested count to its SQL builder and returns an empty string when no Case
    ''' matches.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String
        _CreaCuentaCondicion = ""
        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaPorLlave
                _CreaCuentaCondicion = _CreaCadenaCuentaPorLlave()
            Case OpcionCuenta.CuentaTotalXTipoTransConjunto
                _CreaCuentaCondicion = _CreaCadenaCuentaTotalXTipoTransConjunto()
            Case OpcionCuenta.CuentaPorTipoTransaccion
                _CreaCuentaCondicion = _CreaCadenaCuentaPorTipoTransaccion()
            Case OpcionCuenta.CuentaUsuarioPorTipoTransaccion
                _CreaCuentaCondicion = _CreaCadenaCuentaUsuarioPorTipoTransaccion()
            Case OpcionCuenta.CuentaTipoTransaccionIngreso
                _CreaCuentaCondicion = _CreaCadenaCuentaTipoTransaccionIngreso()
            Case OpcionCuenta.CuentaUsuarioPorIngreso
                _CreaCuentaCondicion = _CreaCadenaCuentaUsuarioPorIngreso()
            Case OpcionCuenta.CuentaTipoTransaccionMovtoInterno
                _CreaCuentaCondicion = _CreaCadenaCuentaTipoTransaccionMovtoInterno()
            Case OpcionCuenta.CuentaUsuarioPorMovtoInterno
                _CreaCuentaCondicion = _CreaCadenaCuentaUsuarioPorMovtoInterno()
            Case OpcionCuenta.CuentaTipoTransaccionSalida
                _CreaCuentaCondicion = _CreaCadenaCuentaTipoTransaccionSalida()
            Case OpcionCuenta.CuentaUsuarioPorSalida
                _CreaCuentaCondicion = _CreaCadenaCuentaUsuarioPorSalida()
            Case OpcionCuenta.CuentaTipoTransaccionIMS
                _CreaCuentaCondicion = _CreaCadenaCuentaTipoTransaccionIMS()
            Case OpcionCuenta.CuentaUsuarioPorIMS
                _CreaCuentaCondicion = _CreaCadenaCuentaUsuarioPorIMS()
        End Select
    End Function

    ''' <summary>
    ''' Builds the count SQL, runs it and returns the first row's nRegistros, or 0 when there is no
    ''' row, the value is null or the query fails.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim X As Object
        Dim cadOuter As String
        Dim CadSQLCuenta As String
        Dim Cuenta As Integer
        ' TipoDB is given the connection key "strConnSQL", and its methods and Err properties are
        ' called late-bound on the returned Object.
        X = TipoDB("strConnSQL")
        Dim Ds As DataSet
        Dim dt As DataTable
        Cuenta = 0
        cadOuter = CadenaOuter()
        CadSQLCuenta = _CreaCuentaCondicion(OpcionCuenta, cadOuter)
        ' While a transaction is open, the current Comando is passed so the count runs on the same
        ' command and sees its uncommitted changes.
        If _EsTransaccion Then
            Ds = X.SeleccionaDB(CadSQLCuenta, "TransConjunto", Comando)
        Else
            Ds = X.SeleccionaDB(CadSQLCuenta, "TransConjunto")
        End If
        ' The error state is copied into _Err and _ErrorStr on every call, so callers must check
        ' them, because a failed query also returns 0.
        _Err = X.Err
        _ErrorStr = X.ErrorStr
        If Not X.err Then
            'Pasa de DATASET a DATATABLE
            dt = Ds.Tables(0)
            ' A null nRegistros maps to Nothing, which becomes 0 when assigned to the Integer
            ' Cuenta.
            If dt.Rows.Count > 0 Then
                Cuenta = IIf(dt.Rows(0).IsNull("nRegistros"), Nothing, dt.Rows(0).Item("nRegistros"))
            End If
        End If
        ' The Integer count is widened to the Double return type.
        _CuentaPorCondicion = Cuenta
    End Function

    Public Sub Agrega()
        ' _Intento is reset to 1 before each add, so the counter starts fresh on every public
        ' Agrega call.
        _Intento = 1
        _Agrega()
    End Sub

    Public Sub Elimina()
        _Elimina()
    End Sub

    Public Sub EliminaXConjunto()
        _EliminaXConjunto()
    End Sub

    Public Sub Modifica()
        _Modifica()
    End Sub

    Public Function Selecciona() As DataSet
        Selecciona = _Selecciona()
    End Function

    Public Function Selecciona(ByVal OpcionConsulta As OpcionConsulta) As DataSet
        Selecciona = _Selecciona(OpcionConsulta)
    End Function

    Public Function SeleccionaLlave() As DataSet
        SeleccionaLlave = _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca() As DataSet
        SeleccionaBusca = _SeleccionaBusca()
    End Function

    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    Public Function SeleccionaBuscaGeneral() As DataSet
        SeleccionaBuscaGeneral = _SeleccionaBuscaGeneral()
    End Function

    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        ' The search combo is always filled for the IDConjunto field; the caller's control is
        ' passed by reference as an untyped Object.
        _ComboBusqueda("IDConjunto", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        ComboSeleccion = _ComboSeleccion(Seleccion)
    End Function

    Public Sub Reinicia()
        _Reinicia()
    End Sub

    Public Sub CopiaConjunto(ByVal _Conjunto As Conjunto_Class)
        _CopiaConjunto(_Conjunto)
    End Sub

    Public Sub CopiaAHistorico()
        _CopiaAHistorico()
    End Sub

    ''' <summary>
    ''' IDBodega, IDCompania and the optional date bounds must be set before calling, because the
    ''' SQL is built from them at call time.
    ''' </summary>
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        CuentaPorCondicion = _CuentaPorCondicion(OpcionCuenta)
    End Function
End Class
