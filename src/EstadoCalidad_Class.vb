''' <summary>
''' Reads quality states from the EstadoCalidad table. It can look up one row by IDEstadoCalidad,
''' load that row into the IDEstadoCalidad and Nombre properties, or list all rows ordered by id.
''' Both queries run through the object returned by TipoDB and copy its Err and ErrorStr into _Err
''' and _ErrorStr, which callers check after each call. SeleccionaProceso needs IDEstadoCalidad to
''' be set first.
''' </summary>
Public Class EstadoCalidad_Class
    Inherits EntidadGenerica_Class

    Public Property IDEstadoCalidad() As String
    Public Property Nombre() As String

    Private Function _SeleccionaLlave() As System.Data.DataSet
        Dim oData As Object = TipoDB("strConnSQL")
        Dim strCmdTxt As String
        Dim datasetResultado As DataSet
        strCmdTxt = "SELECT IDEstadoCalidad, Nombre FROM EstadoCalidad"
        strCmdTxt = strCmdTxt & " WHERE IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        datasetResultado = oData.SeleccionaDB(strCmdTxt, "EstadoCalidad")
        _Err = oData.Err
        _ErrorStr = oData.ErrorStr
        Return datasetResultado
    End Function

    Private Sub _SeleccionaProceso()
        Dim DatasetEntidad As DataSet
        Dim TablaEntidad As DataTable

        ' If the query fails, _Err stays set, TablaEntidad is never assigned, and the Nothing
        ' checks below skip it.
        DatasetEntidad = _SeleccionaLlave() 'Llama a seleccionar por llave primaria

        If Not _Err Then
            TablaEntidad = DatasetEntidad.Tables(0) 'Asigna los datos del recordset a la tabla

            If (TablaEntidad.Rows.Count) > 0 Then
                IDEstadoCalidad = TablaEntidad.Rows(0).Item("IDEstadoCalidad")
                Nombre = TablaEntidad.Rows(0).Item("Nombre")
            Else
                ' A missing row is reported through _Err and _ErrorStr rather than an exception,
                ' and Nombre keeps its previous value.
                _Err = True ' Significa que la tabla que se esta invocando no tiene
                ' información en la base de datos
                _ErrorStr = "Falta información en la entidad EstadoCalidad" & _
                            " para IDEstadoCalidad " & IDEstadoCalidad
            End If
        End If

        If Not DatasetEntidad Is Nothing Then
            DatasetEntidad.Dispose()
            DatasetEntidad = Nothing
        End If

        If Not TablaEntidad Is Nothing Then
            TablaEntidad.Dispose()
            TablaEntidad = Nothing
        End If

    End Sub

    Private Function _SeleccionaBusca() As System.Data.DataSet
        Dim oData As Object = TipoDB("strConnSQL")
        Dim strCmdTxt As String
        Dim datasetResultado As DataSet
        strCmdTxt = "SELECT IDEstadoCalidad,Nombre FROM EstadoCalidad"
        ' WHERE 1=1 places no restriction, so every quality state is returned.
        strCmdTxt = strCmdTxt & " WHERE 1=1"
        strCmdTxt = strCmdTxt & " ORDER BY IDEstadoCalidad asc"
        datasetResultado = oData.SeleccionaDB(strCmdTxt, "EstadoCalidad")
        _Err = oData.Err
        _ErrorStr = oData.ErrorStr
        Return datasetResultado
    End Function

    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    Public Function SeleccionaBusca() As System.Data.DataSet
        Return _SeleccionaBusca()
    End Function

End Class
