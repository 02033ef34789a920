' Maps one row of the CostoRuta table, which holds a cost tied to a route along with weight and
' volume figures, and runs each database operation as SQL text built from the current property
' values. Each operation gets a connection object from TipoDB("strConnSQL") and runs through
' EjecutaDB, SeleccionaDB or CampoDB. Afterwards it copies that object's Err and ErrorStr into the
' inherited _Err and _ErrorStr. Callers fill the properties and call Agrega, Modifica or Elimina,
' or set IDCostoRuta and call SeleccionaProceso to load a row into the properties. Assigning
' Comando beforehand makes later calls run with that object.
Imports Microsoft.VisualBasic
Public Class CostoRuta_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Whenever _EsTransaccion is set, this object is passed unchanged as the last argument of
    ''' EjecutaDB and SeleccionaDB, so statements run with it rather than on their own.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Starts False, and only the Comando setter changes it, always to True; no code here sets it
    ''' back.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _IDCostoRuta As Integer
    Private _IDRuta As Integer
    Private _Costo As Double
    Private _Peso As Double
    Private _Volumen As Double
    Private _PesoInicial As Double
    Private _PesoFinal As Double
    Private _VolumenInicial As Double
    Private _VolumenFinal As Double
    ''' <summary>
    ''' Filled only by _SeleccionaProceso from the joined Ruta.Nombre column; Agrega and Modifica
    ''' never write it.
    ''' </summary>
    Private _NombreRuta As String

    Public Property Comando() As Object
        Get
            Return (_Comando)
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            ' Assigning Comando, even Nothing, turns on _EsTransaccion for the life of the object.
            ' Every later Agrega, Modifica, Elimina or select then passes Comando to the
            ' connection object. Maximo is the one call that ignores it.
            _EsTransaccion = True
        End Set
    End Property

    Public Property IDCostoRuta() As Integer
        Get
            Return (_IDCostoRuta)
        End Get
        Set(ByVal Value As Integer)
            _IDCostoRuta = Value
        End Set
    End Property

    Public Property IDRuta() As Integer
        Get
            Return (_IDRuta)
        End Get
        Set(ByVal Value As Integer)
            _IDRuta = Value
        End Set
    End Property

    ''' <summary>
    ''' This property and the six after it round to nDECIMALES on both set and get. With nDECIMALES
    ''' = 2, setting 1.2345 stores 1.23. Math.Round by default rounds halves to even, so 2.125
    ''' becomes 2.12.
    ''' </summary>
    Public Property Costo() As Double
        Get
            Return (Math.Round(_Costo, nDECIMALES))
        End Get
        Set(ByVal Value As Double)
            _Costo = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    Public Property Peso() As Double
        Get
            Return (Math.Round(_Peso, nDECIMALES))
        End Get
        Set(ByVal Value As Double)
            _Peso = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    Public Property Volumen() As Double
        Get
            Return (Math.Round(_Volumen, nDECIMALES))
        End Get
        Set(ByVal Value As Double)
            _Volumen = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    Public Property PesoInicial() As Double
        Get
            Return (Math.Round(_PesoInicial, nDECIMALES))
        End Get
        Set(ByVal Value As Double)
            _PesoInicial = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    Public Property PesoFinal() As Double
        Get
            Return (Math.Round(_PesoFinal, nDECIMALES))
        End Get
        Set(ByVal Value As Double)
            _PesoFinal = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    Public Property VolumenInicial() As Double
        Get
            Return (Math.Round(_VolumenInicial, nDECIMALES))
        End Get
        Set(ByVal Value As Double)
            _VolumenInicial = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    Public Property VolumenFinal() As Double
        Get
            Return (Math.Round(_VolumenFinal, nDECIMALES))
        End Get
        Set(ByVal Value As Double)
            _VolumenFinal = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    Public ReadOnly Property NombreRuta() As String
        Get
            Return (_NombreRuta)
        End Get
    End Property

    Private Sub _Agrega()
        ' The connection object is late bound, so EjecutaDB, Err and ErrorStr are resolved at run
        ' time, and a misspelled member fails only when the line executes.
        Dim ConSQL As Object = TipoDB("strConnSQL")
        Dim strSQLstr As String

        strSQLstr = "INSERT INTO CostoRuta(IDCostoRuta, IDRuta,"
        strSQLstr = strSQLstr & " Costo, Peso, Volumen, PesoInicial, PesoFinal, VolumenInicial, VolumenFinal)"
        ' IDCostoRuta is inserted exactly as the caller set it; this method does not generate a
        ' key.
        strSQLstr = strSQLstr & " VALUES(" & _IDCostoRuta.ToString & "," & _IDRuta.ToString & ","
        ' Any of the seven measures equal to 0 is written as NULL, so 0 and "no value" are stored
        ' alike; _SeleccionaProceso turns NULL back into 0, so a round trip keeps the value.
        strSQLstr = strSQLstr & IIf(Costo = 0, "NULL", Costo.ToString) & ","
        strSQLstr = strSQLstr & IIf(Peso = 0, "NULL", Peso.ToString) & ","
        strSQLstr = strSQLstr & IIf(Volumen = 0, "NULL", Volumen.ToString) & ","
        strSQLstr = strSQLstr & IIf(PesoInicial = 0, "NULL", PesoInicial.ToString) & ","
        strSQLstr = strSQLstr & IIf(PesoFinal = 0, "NULL", PesoFinal.ToString) & ","
        strSQLstr = strSQLstr & IIf(VolumenInicial = 0, "NULL", VolumenInicial.ToString) & ","
        strSQLstr = strSQLstr & IIf(VolumenFinal = 0, "NULL", VolumenFinal.ToString) & ")"

        If _EsTransaccion Then
            ConSQL.EjecutaDB(strSQLstr, Comando)
        Else
            ConSQL.EjecutaDB(strSQLstr)
        End If

        ' These are overwritten by every statement, so the caller must read _Err right after each
        ' call, before starting another.
        _Err = ConSQL.Err
        _ErrorStr = ConSQL.ErrorStr
    End Sub

    Private Sub _Elimina()
        Dim ConSQL As Object = TipoDB("strConnSQL")
        Dim strSQLstr As String

        ' Only IDCostoRuta is used to pick the row; every other property is ignored.
        strSQLstr = "DELETE FROM CostoRuta" &
            " WHERE IDCostoRuta = " & _IDCostoRuta.ToString

        If _EsTransaccion Then
            ConSQL.EjecutaDB(strSQLstr, Comando)
        Else
            ConSQL.EjecutaDB(strSQLstr)
        End If

        _Err = ConSQL.Err
        _ErrorStr = ConSQL.ErrorStr
    End Sub

    Private Sub _Modifica()
        Dim ConSQL As Object = TipoDB("strConnSQL")
        Dim strSQLstr As String

        ' The UPDATE rewrites every column, IDRuta included, from the current properties. Load the
        ' row with SeleccionaProceso first, or columns the caller did not set take whatever the
        ' object holds, with zeros becoming NULL.
        strSQLstr = "UPDATE CostoRuta" &
            " SET IDRuta = " & _IDRuta.ToString & ","
        strSQLstr = strSQLstr & " Costo             = " & IIf(Costo = 0, "NULL", Costo.ToString) & ","
        strSQLstr = strSQLstr & " Peso              = " & IIf(Peso = 0, "NULL", Peso.ToString) & ","
        strSQLstr = strSQLstr & " Volumen           = " & IIf(Volumen = 0, "NULL", Volumen.ToString) & ","
        strSQLstr = strSQLstr & " PesoInicial       = " & IIf(PesoInicial = 0, "NULL", PesoInicial.ToString) & ","
        strSQLstr = strSQLstr & " PesoFinal         = " & IIf(PesoFinal = 0, "NULL", PesoFinal.ToString) & ","
        strSQLstr = strSQLstr & " VolumenInicial    = " & IIf(VolumenInicial = 0, "NULL", VolumenInicial.ToString) & ","
        strSQLstr = strSQLstr & " VolumenFinal      = " & IIf(VolumenFinal = 0, "NULL", VolumenFinal.ToString)
        strSQLstr = strSQLstr & " WHERE IDCostoRuta = " & _IDCostoRuta.ToString

        If _EsTransaccion Then
            ConSQL.EjecutaDB(strSQLstr, Comando)
        Else
            ConSQL.EjecutaDB(strSQLstr)
        End If

        _Err = ConSQL.Err
        _ErrorStr = ConSQL.ErrorStr
    End Sub

    Private Function _Selecciona() As DataSet
        Dim ConSQL As Object = TipoDB("strConnSQL")
        Dim strSQLstr As String
        Dim dscRecordset As DataSet

        strSQLstr = "SELECT IDCostoRuta,CR.IDRuta,R.Nombre AS NombreRuta,"
        strSQLstr = strSQLstr & " Costo, Peso, Volumen, PesoInicial, PesoFinal, VolumenInicial, VolumenFinal"
        strSQLstr = strSQLstr & " FROM CostoRuta AS CR INNER JOIN Ruta AS R ON CR.IDRuta = R.IDRuta"
        ' CampoOrdena and TipoOrdena come from the base class and are appended as raw text. They
        ' must form a column and direction this joined query accepts, for example "Costo" and
        ' "DESC".
        strSQLstr = strSQLstr & " ORDER BY " & CampoOrdena & " " & TipoOrdena

        If _EsTransaccion Then
            dscRecordset = ConSQL.SeleccionaDB(strSQLstr, "CostoRuta", Comando)
        Else
            dscRecordset = ConSQL.SeleccionaDB(strSQLstr, "CostoRuta")
        End If

        _Err = ConSQL.Err
        _ErrorStr = ConSQL.ErrorStr

        Return (dscRecordset)
    End Function

    Private Function _CreaCadenaRangoPeso() As String
        Dim strSQLstr As String

        strSQLstr = "SELECT IDCostoRuta,CR.IDRuta,R.Nombre AS NombreRuta,"
        strSQLstr = strSQLstr & " Costo, Peso, Volumen, PesoInicial, PesoFinal, VolumenInicial, VolumenFinal"
        strSQLstr = strSQLstr & " FROM CostoRuta AS CR INNER JOIN Ruta AS R ON CR.IDRuta = R.IDRuta"
        ' Selects rows of route _IDRuta whose weight band contains Peso, with both bounds
        ' inclusive. With Peso 10, a band 5-10 and a band 10-20 both match. A row with NULL
        ' PesoInicial or PesoFinal never matches, because a SQL comparison with NULL is not true.
        strSQLstr = strSQLstr & " WHERE CR.IDRuta = " & _IDRuta.ToString
        strSQLstr = strSQLstr & " AND " & Peso.ToString & " >= PesoInicial"
        strSQLstr = strSQLstr & " AND " & Peso.ToString & " <= PesoFinal"

        Return (strSQLstr)
    End Function

    Private Function _CreaCadenaRangoVolumen() As String
        Dim strSQLstr As String

        strSQLstr = "SELECT IDCostoRuta,CR.IDRuta,R.Nombre AS NombreRuta,"
        strSQLstr = strSQLstr & " Costo, Peso, Volumen, PesoInicial, PesoFinal, VolumenInicial, VolumenFinal"
        strSQLstr = strSQLstr & " FROM CostoRuta AS CR INNER JOIN Ruta AS R ON CR.IDRuta = R.IDRuta"
        ' Same shape as the weight query, testing Volumen against VolumenInicial and VolumenFinal;
        ' Peso plays no part here, just as Volumen plays none in the weight query.
        strSQLstr = strSQLstr & " WHERE CR.IDRuta = " & _IDRuta.ToString
        strSQLstr = strSQLstr & " AND " & Volumen.ToString & " >= VolumenInicial"
        strSQLstr = strSQLstr & " AND " & Volumen.ToString & " <= VolumenFinal"

        Return (strSQLstr)
    End Function

    Public Enum TipoConsulta
        RangoPeso
        RangoVolumen
    End Enum

    ''' <summary>
    ''' An OpcionConsulta outside the two cases leaves strCadena as Nothing, and that becomes the
    ''' query text passed to SeleccionaDB.
    ''' </summary>
    Private Function _CreaCadenaConsulta(ByVal OpcionConsulta As TipoConsulta) As String
        Dim strCadena As String = Nothing

        Select Case OpcionConsulta
            Case TipoConsulta.RangoPeso
                strCadena = _CreaCadenaRangoPeso()

            Case TipoConsulta.RangoVolumen
                strCadena = _CreaCadenaRangoVolumen()
        End Select

        Return (strCadena)
    End Function

    Private Function _Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Dim ConSQL As Object = TipoDB("strConnSQL")
        Dim strSQLstr As String
        Dim dscRecordset As DataSet

        ' IDRuta must be set beforehand, plus Peso or Volumen depending on the option. No ORDER BY
        ' is added, so row order is whatever the database returns.
        strSQLstr = _CreaCadenaConsulta(OpcionConsulta)

        If _EsTransaccion Then
            dscRecordset = ConSQL.SeleccionaDB(strSQLstr, "CostoRuta", Comando)
        Else
            dscRecordset = ConSQL.SeleccionaDB(strSQLstr, "CostoRuta")
        End If

        _Err = ConSQL.Err
        _ErrorStr = ConSQL.ErrorStr

        Return (dscRecordset)
    End Function

    Private Function _SeleccionaLlave() As DataSet
        Dim ConSQL As Object = TipoDB("strConnSQL")
        Dim strSQLstr As String
        Dim dscRecordset As DataSet

        strSQLstr = "SELECT IDCostoRuta, CR.IDRuta,R.Nombre AS NombreRuta,"
        strSQLstr = strSQLstr & " Costo, Peso, Volumen, PesoInicial, PesoFinal, VolumenInicial, VolumenFinal"
        strSQLstr = strSQLstr & " FROM CostoRuta AS CR INNER JOIN Ruta AS R ON CR.IDRuta = R.IDRuta"
        ' Filters on IDCostoRuta alone; _SeleccionaProceso reads only the first row of this
        ' result.
        strSQLstr = strSQLstr & " WHERE IDCostoRuta = " & _IDCostoRuta.ToString

        If _EsTransaccion Then
            dscRecordset = ConSQL.SeleccionaDB(strSQLstr, "CostoRuta", Comando)
        Else
            dscRecordset = ConSQL.SeleccionaDB(strSQLstr, "CostoRuta")
        End If

        _Err = ConSQL.Err
        _ErrorStr = ConSQL.ErrorStr

        Return (dscRecordset)
    End Function

    Private Function _SeleccionaBusca() As DataSet
        Dim ConSQL As Object = TipoDB("strConnSQL")
        Dim strSQLstr As String
        Dim dscRecordset As DataSet
        ' Val reads the leading number of ValorBusca and gives 0 for text that has none; for
        ' example "3.5kg" gives 3.5. The invariant culture writes the decimal separator as "."
        ' whatever the machine settings.
        Dim strNumero As String = Val(ValorBusca).ToString(Globalization.CultureInfo.InvariantCulture)

        strSQLstr = "SELECT CR.IDCostoRuta, CR.IDRuta, R.Nombre AS NombreRuta, CR.Costo, CR.Peso, CR.Volumen, CR.PesoInicial, CR.PesoFinal, CR.VolumenInicial, CR.VolumenFinal"
        strSQLstr = strSQLstr & " FROM CostoRuta AS CR INNER JOIN Ruta AS R ON CR.IDRuta = R.IDRuta"
        ' "WHERE 1 = 1" lets every filter begin with AND. If CampoBusca matches none of the cases,
        ' no filter is added and all rows come back in the chosen order.
        strSQLstr = strSQLstr & " WHERE 1 = 1"

        Select Case CampoBusca
            Case "IDCostoRuta"
                ' Numeric fields use exact equality with strNumero, so searching 12 does not match
                ' a stored 12.5.
                strSQLstr = strSQLstr & " AND IDCostoRuta = " & strNumero
            Case "IDRuta"
                strSQLstr = strSQLstr & " AND CR.IDRuta = " & strNumero
            Case "Ruta"
                ' Ruta is a prefix match on the route name: ValorBusca "Nor" becomes LIKE 'Nor%'.
                ' Each single quote is doubled, so "a'b" becomes 'a''b%'.
                strSQLstr = strSQLstr & " AND R.Nombre LIKE '" & CStr(ValorBusca).Replace("'", "''") & "%'"
            Case "Costo"
                strSQLstr = strSQLstr & " AND Costo = " & strNumero
            Case "Peso"
                strSQLstr = strSQLstr & " AND Peso = " & strNumero
            Case "Volumen"
                strSQLstr = strSQLstr & " AND Volumen = " & strNumero
            Case "PesoInicial"
                strSQLstr = strSQLstr & " AND PesoInicial = " & strNumero
            Case "PesoFinal"
                strSQLstr = strSQLstr & " AND PesoFinal = " & strNumero
            Case "VolumenInicial"
                strSQLstr = strSQLstr & " AND VolumenInicial = " & strNumero
            Case "VolumenFinal"
                strSQLstr = strSQLstr & " AND VolumenFinal = " & strNumero
        End Select
        strSQLstr = strSQLstr & " ORDER BY " & CampoOrdena & " " & TipoOrdena

        If _EsTransaccion Then
            dscRecordset = ConSQL.SeleccionaDB(strSQLstr, "CostoRuta", Comando)
        Else
            dscRecordset = ConSQL.SeleccionaDB(strSQLstr, "CostoRuta")
        End If

        _Err = ConSQL.Err
        _ErrorStr = ConSQL.ErrorStr

        Return (dscRecordset)
    End Function

    Private Sub _SeleccionaProceso()
        Dim dsrRecordSet As DataSet = _SeleccionaLlave()
        Dim dtbRecordset As DataTable = Nothing

        ' If the select failed, the properties keep their previous values, and _Err and _ErrorStr
        ' carry the connection's error.
        If _Err = False Then
            dtbRecordset = dsrRecordSet.Tables(0)

            If dtbRecordset.Rows.Count > 0 Then

                ' Values go through the property setters, so the measures are rounded to
                ' nDECIMALES as they load. NombreRuta has no setter, hence the direct field write.
                IDCostoRuta = dtbRecordset.Rows(0).Item("IDCostoRuta")
                IDRuta = dtbRecordset.Rows(0).Item("IDRuta")
                _NombreRuta = dtbRecordset.Rows(0).Item("NombreRuta")
                ' A NULL column yields Nothing, which becomes 0 when assigned to a Double, the
                ' reverse of how Agrega and Modifica write 0 as NULL.
                Costo = IIf(dtbRecordset.Rows(0).IsNull("Costo"), Nothing, dtbRecordset.Rows(0).Item("Costo"))
                Peso = IIf(dtbRecordset.Rows(0).IsNull("Peso"), Nothing, dtbRecordset.Rows(0).Item("Peso"))
                Volumen = IIf(dtbRecordset.Rows(0).IsNull("Volumen"), Nothing, dtbRecordset.Rows(0).Item("Volumen"))
                PesoInicial = IIf(dtbRecordset.Rows(0).IsNull("PesoInicial"), Nothing, dtbRecordset.Rows(0).Item("PesoInicial"))
                PesoFinal = IIf(dtbRecordset.Rows(0).IsNull("PesoFinal"), Nothing, dtbRecordset.Rows(0).Item("PesoFinal"))
                VolumenInicial = IIf(dtbRecordset.Rows(0).IsNull("VolumenInicial"), Nothing, dtbRecordset.Rows(0).Item("VolumenInicial"))
                VolumenFinal = IIf(dtbRecordset.Rows(0).IsNull("VolumenFinal"), Nothing, dtbRecordset.Rows(0).Item("VolumenFinal"))
            Else
                ' An empty result is reported as an error carrying the key, even though the select
                ' itself succeeded.
                _Err = True
                _ErrorStr = "Falta información en la entidad CostoRuta para el IDCostoRuta " & _IDCostoRuta.ToString
            End If
        End If

        ' The DataSet and its first table are disposed whether or not the load succeeded; the
        ' Nothing checks cover the path where no table was taken.
        If dsrRecordSet IsNot Nothing Then
            dsrRecordSet.Dispose()
            dsrRecordSet = Nothing
        End If
        If dtbRecordset IsNot Nothing Then
            dtbRecordset.Dispose()
            dtbRecordset = Nothing
        End If
    End Sub

    Private Function _Maximo() As Long
        Dim ConSQL As Object = TipoDB("strConnSQL")
        Dim strSQLstr As String

        ' Returns the highest IDCostoRuta. CStr then Val turn the scalar into a number, and text
        ' without a leading number gives 0. This query never passes Comando, even when one is set.
        strSQLstr = "SELECT Max(IDCostoRuta) FROM CostoRuta"
        Dim lngValor As Long
        lngValor = CLng(Val(CStr(ConSQL.CampoDB(strSQLstr))))
        _Err = ConSQL.Err
        _ErrorStr = ConSQL.ErrorStr

        Return (lngValor)
    End Function

    ''' <summary>
    ''' The declaration order fixes each Integer code, from 0 for IDCostoRuta to 9 for VolumenFinal,
    ''' matching the order of the comma list given to _ComboBusqueda.
    ''' </summary>
    Private Enum TipoBusqueda
        IDCostoRuta
        IDRuta
        Ruta
        Costo
        Peso
        Volumen
        PesoInicial
        PesoFinal
        VolumenInicial
        VolumenFinal
    End Enum

    ''' <summary>
    ''' Turns an index into the CampoBusca name that _SeleccionaBusca expects; for example, 2 gives
    ''' "Ruta", which searches by name prefix. Any number outside 0 to 9 returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Dim strCampo As String = Nothing

        Select Case Seleccion
            Case TipoBusqueda.IDCostoRuta
                strCampo = "IDCostoRuta"
            Case TipoBusqueda.IDRuta
                strCampo = "IDRuta"
            Case TipoBusqueda.Ruta
                strCampo = "Ruta"
            Case TipoBusqueda.Costo
                strCampo = "Costo"
            Case TipoBusqueda.Peso
                strCampo = "Peso"
            Case TipoBusqueda.Volumen
                strCampo = "Volumen"
            Case TipoBusqueda.PesoInicial
                strCampo = "PesoInicial"
            Case TipoBusqueda.PesoFinal
                strCampo = "PesoFinal"
            Case TipoBusqueda.VolumenInicial
                strCampo = "VolumenInicial"
            Case TipoBusqueda.VolumenFinal
                strCampo = "VolumenFinal"
        End Select

        Return (strCampo)
    End Function

    ''' <summary>
    ''' The public members only forward to the private implementations and add no checks of their
    ''' own.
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

    Public Function Selecciona() As DataSet
        Return (_Selecciona())
    End Function

    Public Function Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Return (_Selecciona(OpcionConsulta))
    End Function

    Public Function SeleccionaLlave() As DataSet
        Return (_SeleccionaLlave())
    End Function

    Public Function SeleccionaBusca() As DataSet
        Return (_SeleccionaBusca())
    End Function

    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    Public Function Maximo() As Long
        Return (_Maximo())
    End Function

    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        ' This list and TipoBusqueda hold the same ten names in the same order. A new search field
        ' needs an entry in both, at the same position, plus a matching Case in _SeleccionaBusca.
        Call _ComboBusqueda("IDCostoRuta,IDRuta,Ruta,Costo,Peso,Volumen,PesoInicial,PesoFinal,VolumenInicial,VolumenFinal", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return (_ComboSeleccion(Seleccion))
    End Function
End Class
