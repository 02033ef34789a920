''' <summary>
''' Maps one PRODUCTOTAREA row to properties and builds SQL text from them to insert, delete, update
''' and select rows. Callers set the properties and then call a public method, which hands off to
''' its private counterpart. Each private method gets a database object from TipoDB("strConnSQL"),
''' runs the statement through late binding, and copies that object's Err and ErrorStr into _Err and
''' _ErrorStr, so callers check those after every call. In most statements a zero number or a
''' Nothing string means "not given": the insert writes NULL for it, and the update and the selects
''' leave it out. SeleccionaProceso runs the transfer query and loads its first row back into the
''' properties.
''' </summary>
Public Class ProductoTarea_Class
    Inherits EntidadGenerica_Class
    Private _IDBodega As Integer
    Private _IDProducto As String
    Private _IDUbicacionFinal As Integer
    Private _IDUbicacionActual As Integer
    ''' <summary>
    ''' Written to SQL with the invariant culture, so the decimal separator is always a point.
    ''' </summary>
    Private _CantidadTransito As Double
    Private _Lote As String
    Private _IDEstadoTarea As Integer
    Private _IDConjunto As String
    ''' <summary>
    ''' Used only as a filter in the transfer query; the insert, update and plain select never read
    ''' or write it.
    ''' </summary>
    Private _IDSector As Integer

    Property IDBodega() As Integer
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Integer)
            _IDBodega = Value
        End Set
    End Property
    Property IDProducto() As String
        Get
            Return _IDProducto
        End Get
        Set(ByVal Value As String)
            _IDProducto = Value
        End Set
    End Property
    Property IDUbicacionFinal() As Integer
        Get
            Return _IDUbicacionFinal
        End Get
        Set(ByVal Value As Integer)
            _IDUbicacionFinal = Value
        End Set
    End Property
    Property IDUbicacionActual() As Integer
        Get
            Return _IDUbicacionActual
        End Get
        Set(ByVal Value As Integer)
            _IDUbicacionActual = Value
        End Set
    End Property
    Property CantidadTransito() As Double
        Get
            Return _CantidadTransito
        End Get
        Set(ByVal Value As Double)
            _CantidadTransito = Value
        End Set
    End Property
    Property Lote() As String
        Get
            Return _Lote
        End Get
        Set(ByVal Value As String)
            _Lote = Value
        End Set
    End Property
    Property IDEstadoTarea() As Integer
        Get
            Return _IDEstadoTarea
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoTarea = Value
        End Set
    End Property
    Property IDConjunto() As String
        Get
            Return _IDConjunto
        End Get
        Set(ByVal Value As String)
            _IDConjunto = Value
        End Set
    End Property

    Property IDSector() As Integer
        Get
            Return _IDSector
        End Get
        Set(ByVal Value As Integer)
            _IDSector = Value
        End Set
    End Property

    ''' <summary>
    ''' Doubles each single quote so a value can sit inside a quoted SQL literal, e.g. L'A1 becomes
    ''' L''A1.
    ''' </summary>
    Private Function SqlTexto(ByVal valor As String) As String
        Return Replace(valor, "'", "''")
    End Function

    Private Sub _Agrega()
        Dim objLORSANIX As Object = TipoDB("strConnSQL")
        Dim Sql As String = "INSERT INTO PRODUCTOTAREA (IDBodega,IDProducto,IDUbicacionActual,IDUbicacionFinal,CantidadTransito,Lote,IDEstadoTarea,IDConjunto)"
        Sql &= "Values(" & IDBodega & ","
        Sql &= "'" & SqlTexto(IDProducto) & "',"


        ' A zero location is written as NULL, so zero itself can never be stored through this
        ' insert.
        Sql &= IIf(IDUbicacionActual = 0, "NULL", IDUbicacionActual.ToString) & ","
        Sql &= IIf(IDUbicacionFinal = 0, "NULL", IDUbicacionFinal.ToString) & ","
        ' Without the invariant culture, 2.5 could become "2,5" under a comma-decimal culture and
        ' add an extra value to the list.
        Sql &= IIf(CantidadTransito = 0, "NULL", CantidadTransito.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        ' VB string = treats Nothing and "" as equal, so an empty lot is also stored as NULL.
        Sql &= IIf(Lote = Nothing, "NULL", "'" & SqlTexto(Lote) & "'") & ","
        ' IIf evaluates both branches and returns Object; the integer becomes text when it is
        ' concatenated.
        Sql &= IIf(IDEstadoTarea = 0, "NULL", IDEstadoTarea) & ","
        Sql &= IIf(IDConjunto = Nothing, "NULL", "'" & SqlTexto(IDConjunto) & "'") & ")"

        objLORSANIX.EjecutaDB(Sql)
        _Err = objLORSANIX.Err
        _ErrorStr = objLORSANIX.ErrorStr
        objLORSANIX = Nothing
    End Sub
    Private Sub _Elimina()
        Dim objLORSANIX As Object = TipoDB("strConnSQL")

        Dim Sql = "DELETE FROM ProductoTarea"
        Sql &= " WHERE IDBodega = " & IDBodega.ToString
        ' The current location filter is optional; without it, every location in the warehouse
        ' matches.
        If IDUbicacionActual <> 0 Then
            Sql &= " AND IDUbicacionActual = " & IDUbicacionActual
        End If

        ' The state is always part of the condition, even when it is zero, and = 0 does not match
        ' a NULL column.
        Sql &= " AND IDEstadoTarea = " & IDEstadoTarea
        ' With no product (Nothing or ""), the delete spans all products for the other conditions.
        If IDProducto <> Nothing Then
            Sql &= " AND IDProducto = '" & SqlTexto(IDProducto) & "'"
        End If
        If IDConjunto <> Nothing Then
            Sql &= " AND IDConjunto = '" & SqlTexto(IDConjunto) & "'"
        End If

        objLORSANIX.EjecutaDB(Sql)
        _Err = objLORSANIX.Err
        _ErrorStr = objLORSANIX.ErrorStr
        objLORSANIX = Nothing
    End Sub
    Private Sub _Modifica()
        Dim objLORSANIX As Object = TipoDB("strConnSQL")
        ' Setting IDBodega to itself keeps the SET list from ever being empty, so each optional
        ' part can end with a comma.
        Dim Sql As String = "UPDATE PRODUCTOTAREA SET IDBodega=" & IDBodega & ","
        If IDProducto <> Nothing Then
            Sql &= "   IDProducto='" & SqlTexto(IDProducto) & "',"
        End If
        If IDUbicacionActual <> 0 Then
            ' This line is only reached for a nonzero value, so the NULL branch is never taken; a
            ' zero value leaves the column as it is.
            Sql &= "   IDUbicacionActual=" & IIf(IDUbicacionActual = 0, "NULL", IDUbicacionActual.ToString) & ","
        End If
        If IDUbicacionFinal <> 0 Then
            Sql &= "   IDUbicacionFinal=" & IIf(IDUbicacionFinal = 0, "NULL", IDUbicacionFinal.ToString) & ","
        End If
        If CantidadTransito <> 0 Then
            Sql &= "   CantidadTransito=" & IIf(CantidadTransito = 0, "NULL", CantidadTransito.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        End If
        If IDEstadoTarea <> 0 Then
            Sql &= "   IDEstadoTarea=" & IIf(IDEstadoTarea = 0, "NULL", IDEstadoTarea) & ","
        End If
        If Lote <> Nothing Then
            Sql &= "   Lote=" & IIf(Lote = Nothing, "NULL", "'" & SqlTexto(Lote) & "'") & ","
        End If
        If IDConjunto <> Nothing Then
            Sql &= "   IDConjunto=" & IIf(IDConjunto = Nothing, "NULL", "'" & SqlTexto(IDConjunto.ToString) & "'")
        End If

        ' Drops the trailing comma left when IDConjunto is not set, e.g. "Lote='X'," becomes
        ' "Lote='X'".
        Sql = Sql.TrimEnd(","c)

        ' The row is found by warehouse, product and both locations as held now, compared with =,
        ' so those properties must hold the stored key values.
        Sql &= " WHERE IDBodega=" & IDBodega & " AND"
        Sql &= "   IDProducto='" & SqlTexto(IDProducto) & "' "
        Sql &= "   AND IDUbicacionActual=" & IDUbicacionActual
        Sql &= "   AND IDUbicacionFinal=" & IDUbicacionFinal

        objLORSANIX.EjecutaDB(Sql)
        _Err = objLORSANIX.Err
        _ErrorStr = objLORSANIX.ErrorStr
        objLORSANIX = Nothing
    End Sub
    Private Function _Selecciona() As DataSet
        Dim objLORSANIX As Object = TipoDB("strConnSQL")
        ' The warehouse filter is always applied; product and locations narrow the result only
        ' when they are set.
        Dim Sql As String = "SELECT IDBodega, IDProducto,IDUBicacionActual,IDUbicacionFinal,"
        Sql &= "   CantidadTransito, Lote,IDEstadoTarea,IDConjunto"
        Sql &= " FROM ProductoTarea"
        Sql &= " WHERE IDBodega=" & IDBodega
        If IDProducto <> Nothing Then
            Sql &= "   And IDProducto='" & SqlTexto(IDProducto) & "'"
        End If
        If IDUbicacionActual <> 0 Then
            Sql &= "   AND IDUbicacionActual=" & IDUbicacionActual
        End If
        If IDUbicacionFinal <> 0 Then
            Sql &= "   AND IDUbicacionFinal=" & IDUbicacionFinal
        End If

        ' The returned DataSet's table is named "ProductoTarea".
        Dim ds As DataSet = objLORSANIX.SeleccionaDB(Sql, "ProductoTarea")
        _Err = objLORSANIX.Err
        _ErrorStr = objLORSANIX.ErrorStr
        objLORSANIX = Nothing

        Return ds
    End Function
    Private Sub _SeleccionaProceso()

        ' Uses whatever warehouse, sector, final location and state filters are already set on
        ' this instance.
        Dim ds As DataSet = _SeleccionaPorTraspasoAutomatico()
        Dim dt As DataTable

        If Not _Err Then
            dt = ds.Tables(0)
            If dt.Rows.Count > 0 Then
                ' Only the first row is loaded, which is the lowest IDUbicacionActual and then
                ' IDConjunto, per the ORDER BY.
                IDBodega = dt.Rows(0).Item("IDBodega")
                IDProducto = dt.Rows(0).Item("IDProducto")
                ' A NULL column becomes Nothing, which is 0 for the Integer and Double properties
                ' and keeps the "not set" convention.
                IDUbicacionActual = IIf(dt.Rows(0).IsNull("IDUbicacionActual"), Nothing, dt.Rows(0).Item("IDUbicacionActual"))
                IDUbicacionFinal = IIf(dt.Rows(0).IsNull("IDUbicacionFinal"), Nothing, dt.Rows(0).Item("IDUbicacionFinal"))
                CantidadTransito = IIf(dt.Rows(0).IsNull("CantidadTransito"), Nothing, dt.Rows(0).Item("CantidadTransito"))
                Lote = IIf(dt.Rows(0).IsNull("Lote"), Nothing, dt.Rows(0).Item("Lote"))
                IDEstadoTarea = IIf(dt.Rows(0).IsNull("IDEstadoTarea"), Nothing, dt.Rows(0).Item("IDEstadoTarea"))
                IDConjunto = IIf(dt.Rows(0).IsNull("IDConjunto"), Nothing, dt.Rows(0).Item("IDConjunto"))
            Else
                ' No matching rows counts as an error, and the message names the product currently
                ' held.
                _Err = True
                _ErrorStr = "Falta información en la entidad ProductoTarea para el IDProducto " & IDProducto
            End If
        End If
        ' Releases the DataSet after its values have been copied into the properties.
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
    End Sub
    Private Function _SeleccionaPorTraspasoAutomatico() As DataSet
        Dim objLORSANIX As Object = TipoDB("strConnSQL")
        ' Returns only tasks that have both a current and a final location; the current location
        ' must exist in Ubicacion for the same warehouse.
        Dim Sql As String = "SELECT  PT.IDProducto,PT.IDBodega,PT.IDUbicacionActual,PT.IDUbicacionFinal,"
        ' Adds the product name from Producto as NombreProducto.
        Sql &= " PT.CantidadTransito,PT.Lote,PT.IDEstadoTarea,P.Nombre NombreProducto,PT.IDConjunto"
        Sql &= " FROM ProductoTarea PT"
        Sql &= "       INNER JOIN Ubicacion U ON U.IDUbicacion=PT.IDUbicacionActual AND U.IDBodega=PT.IDBodega"
        Sql &= "       INNER JOIN Producto P ON P.IDProducto=PT.IDProducto"
        Sql &= " WHERE PT.IDBodega = " & IDBodega.ToString
        Sql &= "  AND PT.IDUbicacionFinal IS NOT NULL AND PT.IDUbicacionActual IS NOT NULL"
        ' On an Integer, <> Nothing means nonzero, so a sector of 0 applies no sector filter.
        If _IDSector <> Nothing Then
            Sql &= "  AND U.IDSector=" & _IDSector.ToString
        End If
        If IDUbicacionFinal <> 0 Then
            Sql &= "    AND PT.IDUbicacionFinal=" & IDUbicacionFinal.ToString
        End If
        If IDEstadoTarea <> 0 Then
            Sql &= "    AND PT.IDEstadoTarea=" & IDEstadoTarea
        End If
        ' Rows come back grouped by current location, then by IDConjunto, which sets the row
        ' SeleccionaProceso picks.
        Sql &= " ORDER BY IDUbicacionActual,IDConjunto"

        Dim ds As DataSet = objLORSANIX.SeleccionaDB(Sql, "ProductoTarea")
        _Err = objLORSANIX.Err
        _ErrorStr = objLORSANIX.ErrorStr

        Return ds
    End Function
    ''' <summary>
    ''' The public methods only forward to the private ones; results and errors come through the
    ''' properties, _Err and _ErrorStr, or the returned DataSet.
    ''' </summary>
    Sub Agrega()
        _Agrega()
    End Sub
    Sub Elimina()
        _Elimina()
    End Sub
    Sub Modifica()
        _Modifica()
    End Sub
    Function Selecciona() As DataSet
        Selecciona = _Selecciona()
    End Function
    Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub
    ''' <summary>
    ''' Returns every matching row, unlike SeleccionaProceso, which keeps only the first.
    ''' </summary>
    Function SeleccionaTraspasoAutomatico() As DataSet
        Return _SeleccionaPorTraspasoAutomatico()
    End Function

End Class
