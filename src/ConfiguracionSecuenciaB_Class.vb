' Maps one row of the ConfiguracionSecuenciaB table, identified by the pair IDBodega and
' IDTipoSecuenciaB, onto properties, and builds insert, delete, update, select, search and count
' statements as SQL text from those properties. Every statement runs through the object returned
' by TipoDB("strConnSQL"), and its Err and ErrorStr are then copied into _Err and _ErrorStr. Every
' select joins Bodega and TipoSecuenciaB to add their names. Once Comando has been assigned, every
' later call passes it along with the SQL. The public methods only forward to the private ones.
Imports System
Imports System.Data
Imports Microsoft.VisualBasic

''' <summary>
''' _Err, _ErrorStr, CampoOrdena, TipoOrdena, CampoBusca, ValorBusca, TipoDB, CadenaOuter and
''' _ComboBusqueda are used here but are not declared in this class.
''' </summary>
Public Class ConfiguracionSecuenciaB_Class
    Inherits EntidadGenerica_Class

    '============================================================================
    ' Declaraciones.
    '  _Err        :   Si hubo error o no.
    '  _ErrorStr   :   La cadena de error.
    '============================================================================
    Private _Comando As Object
    ''' <summary>
    ''' Starts False, and only the Comando setter changes it, always to True. No shown code resets
    ''' it, so after one assignment of Comando every later operation on this instance passes that
    ''' command.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _IDBodega As Long
    Private _IDTipoSecuenciaB As Integer
    ''' <summary>
    ''' Anio, Mes and Dia are text, not numbers. Every statement writes them as quoted string
    ''' literals, and searches on them compare by text prefix.
    ''' </summary>
    Private _Anio As String
    Private _Mes As String
    Private _Dia As String
    Private _NmonicoBodega As String
    Private _NombreBodega As String
    Private _NombreTipoSecuenciaB As String


    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal nCom As Object)
            _Comando = nCom
            _EsTransaccion = True
        End Set
    End Property

    Public Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal nCom As Long)
            _IDBodega = nCom
        End Set
    End Property

    Public Property IDTipoSecuenciaB() As Integer
        Get
            Return _IDTipoSecuenciaB
        End Get
        Set(ByVal nCom As Integer)
            _IDTipoSecuenciaB = nCom
        End Set
    End Property

    Public Property Anio() As String
        Get
            Return _Anio
        End Get
        Set(ByVal nCom As String)
            _Anio = nCom
        End Set
    End Property

    Public Property Mes() As String
        Get
            Return _Mes
        End Get
        Set(ByVal nCom As String)
            _Mes = nCom
        End Set
    End Property

    Public Property Dia() As String
        Get
            Return _Dia
        End Get
        Set(ByVal nCom As String)
            _Dia = nCom
        End Set
    End Property

    Public Property NmonicoBodega() As String
        Get
            Return _NmonicoBodega
        End Get
        Set(ByVal nCom As String)
            _NmonicoBodega = nCom
        End Set
    End Property

    ''' <summary>
    ''' There is no setter. Only _SeleccionaProceso fills this and NombreTipoSecuenciaB, from the
    ''' names in the joined Bodega and TipoSecuenciaB tables.
    ''' </summary>
    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property

    Public ReadOnly Property NombreTipoSecuenciaB() As String
        Get
            Return _NombreTipoSecuenciaB
        End Get
    End Property

    ''' <summary>
    ''' Builds one INSERT from the current property values. The two IDs go in as bare numbers, and
    ''' the four text values go inside quotes with each single quote doubled, so a Mes of O'X is
    ''' written as 'O''X'. No existence check is made first. CuentaPorCondicion(CuentaPorLlave)
    ''' tells how many rows already hold this key pair.
    ''' </summary>
    Private Sub _Agrega()
        Dim dbX As Object
        Dim rshTmp As String
        dbX = TipoDB("strConnSQL")
        '       Genera la consulta de inserción.
        rshTmp = "INSERT INTO ConfiguracionSecuenciaB (IDBodega,IDTipoSecuenciaB,"
        rshTmp = rshTmp & " Anio,Mes,Dia,NmonicoBodega)"
        rshTmp = rshTmp & " VALUES ("
        rshTmp = rshTmp & IDBodega.ToString & ","
        rshTmp = rshTmp & IDTipoSecuenciaB.ToString & ",'"
        rshTmp = rshTmp & Replace(Anio, "'", "''") & "','"
        rshTmp = rshTmp & Replace(Mes, "'", "''") & "','"
        rshTmp = rshTmp & Replace(Dia, "'", "''") & "','"
        rshTmp = rshTmp & Replace(NmonicoBodega, "'", "''") & "')"
        'Ejecuta la inserción.
        If _EsTransaccion Then
            dbX.EjecutaDB(rshTmp, Comando)
        Else
            dbX.EjecutaDB(rshTmp)
        End If
        '       Obtiene los posibles errores.
        _Err = dbX.Err
        _ErrorStr = dbX.ErrorStr
    End Sub

    ''' <summary>
    ''' Only the key pair matters here. With IDBodega = 3 and IDTipoSecuenciaB = 1, the statement
    ''' ends in "WHERE IDBodega = 3 AND IDTipoSecuenciaB = 1"; the text properties are ignored.
    ''' </summary>
    Private Sub _Elimina()
        Dim dbX As Object
        Dim rshTmp As String
        dbX = TipoDB("strConnSQL")
        '       Genera la consulta de eliminación.
        rshTmp = "DELETE FROM ConfiguracionSecuenciaB"
        rshTmp = rshTmp & " WHERE IDBodega = " & IDBodega.ToString
        rshTmp = rshTmp & " AND IDTipoSecuenciaB = " & IDTipoSecuenciaB.ToString
        '       Ejecuta la eliminación.
        If _EsTransaccion Then
            dbX.EjecutaDB(rshTmp, Comando)
        Else
            dbX.EjecutaDB(rshTmp)
        End If
        '       Obtiene los posibles errores.
        _Err = dbX.Err
        _ErrorStr = dbX.ErrorStr
    End Sub

    ''' <summary>
    ''' Rewrites the four text columns of the row matched by the key pair. The key columns appear
    ''' only in WHERE, never in SET, so moving a configuration to another key pair takes Elimina
    ''' followed by Agrega.
    ''' </summary>
    Private Sub _Modifica()
        Dim dbX As Object
        Dim rshTmp As String
        dbX = TipoDB("strConnSQL")
        '       Genera la consulta de actualización.
        rshTmp = "UPDATE ConfiguracionSecuenciaB SET "
        rshTmp = rshTmp & " Anio = '" & Replace(Anio, "'", "''") & "',"
        rshTmp = rshTmp & " Mes = '" & Replace(Mes, "'", "''") & "',"
        rshTmp = rshTmp & " Dia = '" & Replace(Dia, "'", "''") & "',"
        rshTmp = rshTmp & " NmonicoBodega = '" & Replace(NmonicoBodega, "'", "''") & "'"
        rshTmp = rshTmp & " WHERE IDBodega = " & IDBodega.ToString
        rshTmp = rshTmp & " AND IDTipoSecuenciaB = " & IDTipoSecuenciaB.ToString
        '       Ejecuta la actualización.
        If _EsTransaccion Then
            dbX.EjecutaDB(rshTmp, Comando)
        Else
            dbX.EjecutaDB(rshTmp)
        End If
        '       Obtiene los posibles errores.
        _Err = dbX.Err
        _ErrorStr = dbX.ErrorStr
    End Sub

    ''' <summary>
    ''' Returns every configuration row as a DataSet table named ConfiguracionSecuenciaB. Because
    ''' both joins are INNER, a row appears only when its IDBodega exists in Bodega and its
    ''' IDTipoSecuenciaB exists in TipoSecuenciaB.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim dbX As Object
        Dim rshTmp As String
        Dim dstTmp As DataSet
        dbX = TipoDB("strConnSQL")
        '       Genera la consulta de selección.
        rshTmp = "SELECT CS.IDBodega, B.Nombre AS NombreBodega, CS.IDTipoSecuenciaB, TS.Nombre AS NombreTipoSecuenciaB, CS.Anio, CS.Mes, CS.Dia, CS.NmonicoBodega"
        rshTmp = rshTmp & " FROM ConfiguracionSecuenciaB AS CS INNER JOIN"
        rshTmp = rshTmp & " Bodega AS B ON CS.IDBodega = B.IDBodega INNER JOIN"
        rshTmp = rshTmp & " TipoSecuenciaB AS TS ON CS.IDTipoSecuenciaB = TS.IDTipoSecuenciaB"
        ' Or and OrElse evaluate left to right here. A custom ORDER BY is used only when
        ' CampoOrdena and TipoOrdena are both set and _OrdenValido accepts them; otherwise rows
        ' come in key order. TipoOrdena is appended as given, not in the trimmed upper-case form
        ' that _OrdenValido checked.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            rshTmp = rshTmp & " ORDER BY CS.IDBodega,CS.IDTipoSecuenciaB"
        Else
            rshTmp = rshTmp & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        'Ejecuta la consulta.
        If _EsTransaccion Then
            dstTmp = dbX.SeleccionaDB(rshTmp, "ConfiguracionSecuenciaB", Comando)
        Else
            dstTmp = dbX.SeleccionaDB(rshTmp, "ConfiguracionSecuenciaB")
        End If
        '       Obtiene los posibles errores.
        _Err = dbX.Err
        _ErrorStr = dbX.ErrorStr
        '       Devuelve datos.
        _Selecciona = dstTmp
    End Function

    ''' <summary>
    ''' Same columns and joins as _Selecciona, filtered to the current key pair and left unsorted.
    ''' _SeleccionaProceso reads only the first row of the result.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim dbX As Object
        Dim rshTmp As String
        Dim dstTmp As DataSet
        dbX = TipoDB("strConnSQL")
        '       Genera la consulta de selección.
        rshTmp = "SELECT CS.IDBodega, B.Nombre AS NombreBodega, CS.IDTipoSecuenciaB, TS.Nombre AS NombreTipoSecuenciaB, CS.Anio, CS.Mes, CS.Dia, CS.NmonicoBodega"
        rshTmp = rshTmp & " FROM ConfiguracionSecuenciaB AS CS INNER JOIN"
        rshTmp = rshTmp & " Bodega AS B ON CS.IDBodega = B.IDBodega INNER JOIN"
        rshTmp = rshTmp & " TipoSecuenciaB AS TS ON CS.IDTipoSecuenciaB = TS.IDTipoSecuenciaB"
        rshTmp = rshTmp & " WHERE CS.IDBodega = " & IDBodega.ToString
        rshTmp = rshTmp & " AND CS.IDTipoSecuenciaB = " & IDTipoSecuenciaB.ToString
        'Ejecuta la consulta.
        If _EsTransaccion Then
            dstTmp = dbX.SeleccionaDB(rshTmp, "ConfiguracionSecuenciaB", Comando)
        Else
            dstTmp = dbX.SeleccionaDB(rshTmp, "ConfiguracionSecuenciaB")
        End If
        '       Obtiene los posibles errores.
        _Err = dbX.Err
        _ErrorStr = dbX.ErrorStr
        '       Devuelve datos.
        _SeleccionaLlave = dstTmp
    End Function

    ''' <summary>
    ''' Adds at most one filter, chosen by the text in CampoBusca and using ValorBusca. The names in
    ''' the Case labels are the ones ComboBusqueda lists and _ComboSeleccion returns.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim dbX As Object
        Dim rshTmp As String
        Dim dstTmp As DataSet
        dbX = TipoDB("strConnSQL")
        '       Genera la consulta de selección.
        rshTmp = "SELECT CS.IDBodega, B.Nombre AS NombreBodega, CS.IDTipoSecuenciaB, TS.Nombre AS NombreTipoSecuenciaB, CS.Anio, CS.Mes, CS.Dia, CS.NmonicoBodega"
        rshTmp = rshTmp & " FROM ConfiguracionSecuenciaB AS CS INNER JOIN"
        rshTmp = rshTmp & " Bodega AS B ON CS.IDBodega = B.IDBodega INNER JOIN"
        rshTmp = rshTmp & " TipoSecuenciaB AS TS ON CS.IDTipoSecuenciaB = TS.IDTipoSecuenciaB"
        ' "1 = 1" lets the optional filter always begin with AND. When CampoBusca matches no Case,
        ' no filter is added and every joined row is returned.
        rshTmp = rshTmp & " WHERE 1 = 1"
        Select Case CampoBusca
            Case "IDBodega"
                ' Val reads only the leading number, so "12abc" searches for 12 and "abc" searches
                ' for 0.
                rshTmp = rshTmp & " AND CS.IDBodega = " & Val(ValorBusca)
            Case "Bodega"
                ' Text searches match by prefix: a ValorBusca of Cen becomes LIKE 'Cen%'. Bodega
                ' and TipoSecuenciaB search the joined names, not the IDs.
                rshTmp = rshTmp & " AND B.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDTipoSecuenciaB"
                rshTmp = rshTmp & " AND CS.IDTipoSecuenciaB = " & Val(ValorBusca)
            Case "TipoSecuenciaB"
                rshTmp = rshTmp & " AND TS.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "Anio"
                rshTmp = rshTmp & " AND CS.Anio LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "Mes"
                rshTmp = rshTmp & " AND CS.Mes LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "Dia"
                rshTmp = rshTmp & " AND CS.Dia LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "NmonicoBodega"
                rshTmp = rshTmp & " AND CS.NmonicoBodega LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            rshTmp = rshTmp & " ORDER BY CS.IDBodega,CS.IDTipoSecuenciaB"
        Else
            rshTmp = rshTmp & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        'Ejecuta la consulta.
        If _EsTransaccion Then
            dstTmp = dbX.SeleccionaDB(rshTmp, "ConfiguracionSecuenciaB", Comando)
        Else
            dstTmp = dbX.SeleccionaDB(rshTmp, "ConfiguracionSecuenciaB")
        End If
        '       Obtiene los posibles errores.
        _Err = dbX.Err
        _ErrorStr = dbX.ErrorStr
        '       Devuelve datos.
        _SeleccionaBusca = dstTmp
    End Function

    ''' <summary>
    ''' Loads the row for the current key pair into the properties, including the two read-only
    ''' names. Set IDBodega and IDTipoSecuenciaB before calling.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim dstTmp As DataSet
        Dim dtt As DataTable
        dstTmp = _SeleccionaLlave()
        If Not _Err Then
            'Si a sido correcta la ejecucion.
            dtt = dstTmp.Tables(0)
            ' An empty result is turned into an error whose message ends with the key, such as
            ' "3,1". The properties then keep whatever values they had before.
            If dtt.Rows.Count > 0 Then
                IDBodega = dtt.Rows(0).Item("IDBodega")
                _NombreBodega = dtt.Rows(0).Item("NombreBodega")
                IDTipoSecuenciaB = dtt.Rows(0).Item("IDTipoSecuenciaB")
                _NombreTipoSecuenciaB = dtt.Rows(0).Item("NombreTipoSecuenciaB")
                Anio = dtt.Rows(0).Item("Anio")
                Mes = dtt.Rows(0).Item("Mes")
                Dia = dtt.Rows(0).Item("Dia")
                NmonicoBodega = dtt.Rows(0).Item("NmonicoBodega")
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad ConfiguracionSecuenciaB" & " para el IDBodega,IDTipoSecuenciaB "
                _ErrorStr += IDBodega.ToString & "," & IDTipoSecuenciaB.ToString
            End If
        End If
        ' dstTmp can be Nothing when the query failed, and dtt is assigned only on success, so
        ' both are checked before Dispose.
        If Not IsNothing(dstTmp) Then
            dstTmp.Dispose()
            dstTmp = Nothing
        End If
        If Not IsNothing(dtt) Then
            dtt.Dispose()
            dtt = Nothing
        End If
    End Sub

    ''' <summary>
    ''' An IDBodega of 0 means no filter, and all rows come back. Any other value limits the result
    ''' to that warehouse with every IDTipoSecuenciaB; IDTipoSecuenciaB itself is never used as a
    ''' filter here.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim dbX As Object
        Dim rshTmp As String
        Dim dstTmp As DataSet
        dbX = TipoDB("strConnSQL")
        '       Genera la consulta de selección.
        rshTmp = "SELECT CS.IDBodega, B.Nombre AS NombreBodega, CS.IDTipoSecuenciaB, TS.Nombre AS NombreTipoSecuenciaB, CS.Anio, CS.Mes, CS.Dia, CS.NmonicoBodega"
        rshTmp = rshTmp & " FROM ConfiguracionSecuenciaB AS CS INNER JOIN"
        rshTmp = rshTmp & " Bodega AS B ON CS.IDBodega = B.IDBodega INNER JOIN"
        rshTmp = rshTmp & " TipoSecuenciaB AS TS ON CS.IDTipoSecuenciaB = TS.IDTipoSecuenciaB"
        rshTmp = rshTmp & " WHERE 1 = 1"
        '       Reglas de negocio.
        If IDBodega <> 0 Then
            rshTmp = rshTmp & " AND CS.IDBodega = " & IDBodega.ToString
        End If
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            rshTmp = rshTmp & " ORDER BY CS.IDBodega,CS.IDTipoSecuenciaB"
        Else
            rshTmp = rshTmp & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        'Ejecuta la consulta.
        If _EsTransaccion Then
            dstTmp = dbX.SeleccionaDB(rshTmp, "ConfiguracionSecuenciaB", Comando)
        Else
            dstTmp = dbX.SeleccionaDB(rshTmp, "ConfiguracionSecuenciaB")
        End If
        '       Obtiene los posibles errores.
        _Err = dbX.Err
        _ErrorStr = dbX.ErrorStr
        '       Devuelve datos.
        _SeleccionaBuscaGeneral = dstTmp
    End Function

    ''' <summary>
    ''' Accepts TipoOrdena only as ASC or DESC, ignoring case and outer spaces. CampoOrdena may hold
    ''' only letters, digits, underscore, dot, comma and square brackets. "CS.Anio" with "desc"
    ''' passes, while "B.Nombre DESC" as the field fails on its space. "CS.Anio,CS.Mes" passes, and
    ''' the direction then applies to the last column only.
    ''' </summary>
    Private Function _OrdenValido() As Boolean
        Dim Campo As String = CStr(CampoOrdena)
        Dim Tipo As String = CStr(TipoOrdena)
        If Campo Is Nothing OrElse Tipo Is Nothing Then Return False
        Tipo = Tipo.Trim().ToUpperInvariant()
        If Tipo <> "ASC" AndAlso Tipo <> "DESC" Then Return False
        For Each c As Char In Campo
            If Not (Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "."c OrElse c = ","c OrElse c = "["c OrElse c = "]"c) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Turns a list position into the search field name in the same order ComboBusqueda lists them,
    ''' so 5 gives "Mes". Any value outside 0 to 7 returns Nothing, and a Nothing CampoBusca matches
    ''' no Case in _SeleccionaBusca.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Dim StrTmp As String
        Select Case Seleccion
            Case 0
                StrTmp = "IDBodega"
            Case 1
                StrTmp = "Bodega"
            Case 2
                StrTmp = "IDTipoSecuenciaB"
            Case 3
                StrTmp = "TipoSecuenciaB"
            Case 4
                StrTmp = "Anio"
            Case 5
                StrTmp = "Mes"
            Case 6
                StrTmp = "Dia"
            Case 7
                StrTmp = "NmonicoBodega"
        End Select
        '       Devuelve valores.
        _ComboSeleccion = StrTmp
    End Function

    ''' <summary>
    ''' Counts only in ConfiguracionSecuenciaB, without joins, so a row is counted even when its
    ''' Bodega or TipoSecuenciaB row is absent.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorLlave() As String
        Dim lsSQL As String
        lsSQL = "SELECT Count(*) AS nRegistros" & " FROM ConfiguracionSecuenciaB"
        lsSQL = lsSQL & " WHERE IDBodega = " & IDBodega.ToString
        lsSQL = lsSQL & " AND IDTipoSecuenciaB = " & IDTipoSecuenciaB.ToString
        _CreaCadenaCuentaPorLlave = lsSQL
    End Function

    ''' <summary>
    ''' Only CuentaPorLlave produces SQL, and it ignores cadOuter. Any other value returns Nothing.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, cadOuter As String) As String

        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaPorLlave
                _CreaCuentaCondicion = _CreaCadenaCuentaPorLlave()
        End Select
    End Function

    ''' <summary>
    ''' The text from CadenaOuter is replaced by _CreaCuentaCondicion for CuentaPorLlave. The count
    ''' is read from column nRegistros of the first row and returned widened to Double: 1 means one
    ''' row holds the current key pair, and 0 means none.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim dtt As DataTable
        Dim dst As DataSet
        Dim dbX As Object
        Dim lsSQL As String
        Dim Cuenta As Integer = 0
        dbX = TipoDB("strConnSQL")
        '       Pone la cadena que incluye el filtro.
        lsSQL = CadenaOuter()
        lsSQL = _CreaCuentaCondicion(OpcionCuenta, lsSQL)
        '       Ejecuta la consulta.
        If _EsTransaccion Then
            dst = dbX.SeleccionaDB(lsSQL, "ConfiguracionSecuenciaB", Comando)
        Else
            dst = dbX.SeleccionaDB(lsSQL, "ConfiguracionSecuenciaB")
        End If
        ' _Err and _ErrorStr are written from this query whether it fails or succeeds.
        _Err = dbX.Err
        _ErrorStr = dbX.ErrorStr
        If Not dbX.err Then
            '       Pone la cadena la fila y la columna.
            dtt = dst.Tables(0)
            ' IIf evaluates both branches. A null count becomes Nothing, which converts to 0 in
            ' the Integer Cuenta.
            If dtt.Rows.Count > 0 Then Cuenta = IIf(dtt.Rows(0).IsNull("nRegistros"), Nothing, dtt.Rows(0).Item("nRegistros"))
        Else
            _Err = dbX.Err
            _ErrorStr = dbX.ErrorStr
        End If
        '       Libera espacio.
        If Not IsNothing(dst) Then
            dst.Dispose()
            dst = Nothing
        End If
        If Not IsNothing(dtt) Then
            dtt.Dispose()
            dtt = Nothing
        End If
        '       Devuelve datos.
        _CuentaPorCondicion = Cuenta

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
        Selecciona = _Selecciona()
    End Function

    Public Function SeleccionaLlave() As DataSet
        SeleccionaLlave = _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca() As DataSet
        SeleccionaBusca = _SeleccionaBusca()
    End Function

    Public Function SeleccionaBuscaGeneral() As DataSet
        SeleccionaBuscaGeneral = _SeleccionaBuscaGeneral()
    End Function

    Public Sub SeleccionaProceso()
        Call _SeleccionaProceso()
    End Sub

    ''' <summary>
    ''' The eight names are passed in this order, so a position chosen in the filled list is the
    ''' index that ComboSeleccion turns back into a search field name.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        Call _ComboBusqueda("IDBodega,Bodega,IDTipoSecuenciaB,TipoSecuenciaB,Anio,Mes,Dia,NmonicoBodega", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        ComboSeleccion = _ComboSeleccion(Seleccion)
    End Function

    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        CuentaPorCondicion = _CuentaPorCondicion(OpcionCuenta)

    End Function

    ''' <summary>
    ''' Selects the kind of count in CuentaPorCondicion.
    ''' </summary>
    Enum OpcionCuenta
        CuentaPorLlave
    End Enum

    Private Enum TipoBusqueda
        IDBodega
        Bodega
        IDTipoSecuenciaB
        TipoSecuenciaB
        Anio
        Mes
        NmonicoBodega
    End Enum

End Class
