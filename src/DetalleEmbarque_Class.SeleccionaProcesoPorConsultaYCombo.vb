' Moves shipment-detail rows between the database and this object's properties. _SeleccionaProceso
' calls _Selecciona with a query option and copies the first row into the properties.
' _SeleccionaBuscaGeneral builds a joined search from the filter properties and from CampoOrdena
' and TipoOrdena, which callers set first. The database methods copy the helper's Err and ErrorStr
' into _Err and _ErrorStr, which callers read before using results, and when _EsTransaccion is set
' they pass Comando so the query runs on that command. _ComboSeleccion and _CuentaPorLlave only
' return text, a column name or a SQL string, and run nothing.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient

Partial Public Class DetalleEmbarque_Class
    Inherits EntidadGenerica_Class

#Region " Metodos "

#Region "Seleccion"

    ''' <summary>
    ''' Loads the first returned row into the properties and backing fields and ignores any further
    ''' rows. A NULL column becomes Nothing, which a value-typed target turns into its default, for
    ''' example 0 for a number. With no rows it sets _Err and a "not found" message instead. If
    ''' _Selecciona already reported an error, nothing is assigned.
    ''' </summary>
    Private Sub _SeleccionaProceso(ByVal OpcionConsulta As TipoConsulta)

        Dim Datos As DataSet = _Selecciona(OpcionConsulta)
        Dim Tabla As DataTable

        If Not _Err Then
            Tabla = Datos.Tables(0)
            If Tabla.Rows.Count > 0 Then
                ' IIf evaluates both arguments, but reading a NULL cell returns DBNull rather than
                ' throwing, so this is harmless. Every named column must exist in the result, or
                ' the indexer throws.
                IDEmbarque = IIf(Tabla.Rows(0).IsNull("IDEmbarque"), Nothing, Tabla.Rows(0)("IDEmbarque"))
                IDDetalleEmbarque = IIf(Tabla.Rows(0).IsNull("IDDetalleEmbarque"), Nothing, Tabla.Rows(0)("IDDetalleEmbarque"))
                IDEstadoEmbarque = IIf(Tabla.Rows(0).IsNull("IDEstadoEmbarque"), Nothing, Tabla.Rows(0)("IDEstadoEmbarque"))
                ' Display names and location details are written straight to underscore fields,
                ' not through properties. DataTable column lookup falls back to a case-insensitive
                ' match, so this name still finds the search query's "NombreEstadoembarque" alias.
                _NombreEstadoEmbarque = IIf(Tabla.Rows(0).IsNull("NombreEstadoEmbarque"), Nothing, Tabla.Rows(0)("NombreEstadoEmbarque"))
                IDTipoAgrupacion = IIf(Tabla.Rows(0).IsNull("IDTipoAgrupacion"), Nothing, Tabla.Rows(0)("IDTipoAgrupacion"))
                _NombreTipoAgrupacion = IIf(Tabla.Rows(0).IsNull("NombreTipoAgrupacion"), Nothing, Tabla.Rows(0)("NombreTipoAgrupacion"))
                IDTipoTransporte = IIf(Tabla.Rows(0).IsNull("IDTipoTransporte"), Nothing, Tabla.Rows(0)("IDTipoTransporte"))
                _NombreTipoTransporte = IIf(Tabla.Rows(0).IsNull("NombreTipoTransporte"), Nothing, Tabla.Rows(0)("NombreTipoTransporte"))
                IDUnidadTransporte = IIf(Tabla.Rows(0).IsNull("IDUnidadTransporte"), Nothing, Tabla.Rows(0)("IDUnidadTransporte"))
                _NombreUnidadTransporte = IIf(Tabla.Rows(0).IsNull("NombreUnidadTransporte"), Nothing, Tabla.Rows(0)("NombreUnidadTransporte"))
                IDRecepcionTransporte = IIf(Tabla.Rows(0).IsNull("IDRecepcionTransporte"), Nothing, Tabla.Rows(0)("IDRecepcionTransporte"))
                IDBodega = IIf(Tabla.Rows(0).IsNull("IDBodega"), Nothing, Tabla.Rows(0)("IDBodega"))
                _NombreBodega = IIf(Tabla.Rows(0).IsNull("NombreBodega"), Nothing, Tabla.Rows(0)("NombreBodega"))
                IDAnden = IIf(Tabla.Rows(0).IsNull("IDAnden"), Nothing, Tabla.Rows(0)("IDAnden"))
                _NombreAnden = IIf(Tabla.Rows(0).IsNull("NombreAnden"), Nothing, Tabla.Rows(0)("NombreAnden"))
                IDTipoSecuenciaCarga = IIf(Tabla.Rows(0).IsNull("IDTipoSecuenciaCarga"), Nothing, Tabla.Rows(0)("IDTipoSecuenciaCarga"))
                _NombreTipoSecuenciaCarga = IIf(Tabla.Rows(0).IsNull("NombreTipoSecuenciaCarga"), Nothing, Tabla.Rows(0)("NombreTipoSecuenciaCarga"))
                IDUbicacion = IIf(Tabla.Rows(0).IsNull("IDUbicacion"), Nothing, Tabla.Rows(0)("IDUbicacion"))
                ' These location fields come from the Ubicacion LEFT JOIN in the search query.
                ' They are Nothing when the detail has no matching location.
                _IDNave = IIf(Tabla.Rows(0).IsNull("IDNave"), Nothing, Tabla.Rows(0)("IDNave"))
                _IDArea = IIf(Tabla.Rows(0).IsNull("IDArea"), Nothing, Tabla.Rows(0)("IDArea"))
                _IDSector = IIf(Tabla.Rows(0).IsNull("IDSector"), Nothing, Tabla.Rows(0)("IDSector"))
                _IDPasillo = IIf(Tabla.Rows(0).IsNull("IDPasillo"), Nothing, Tabla.Rows(0)("IDPasillo"))
                _IDLado = IIf(Tabla.Rows(0).IsNull("IDLado"), Nothing, Tabla.Rows(0)("IDLado"))
                _PosX = IIf(Tabla.Rows(0).IsNull("PosX"), Nothing, Tabla.Rows(0)("PosX"))
                _PosY = IIf(Tabla.Rows(0).IsNull("PosY"), Nothing, Tabla.Rows(0)("PosY"))
                _Capacidad = IIf(Tabla.Rows(0).IsNull("Capacidad"), Nothing, Tabla.Rows(0)("Capacidad"))
                IDEstadoSurtido = IIf(Tabla.Rows(0).IsNull("IDEstadoSurtido"), Nothing, Tabla.Rows(0)("IDEstadoSurtido"))
                _NombreEstadoSurtido = IIf(Tabla.Rows(0).IsNull("NombreEstadoSurtido"), Nothing, Tabla.Rows(0)("NombreEstadoSurtido"))
                IDEstadoCarga = IIf(Tabla.Rows(0).IsNull("IDEstadoCarga"), Nothing, Tabla.Rows(0)("IDEstadoCarga"))
                _NombreEstadoCarga = IIf(Tabla.Rows(0).IsNull("NombreEstadoCarga"), Nothing, Tabla.Rows(0)("NombreEstadoCarga"))
                IDEstadoPresurtido = IIf(Tabla.Rows(0).IsNull("IDEstadoPresurtido"), Nothing, Tabla.Rows(0)("IDEstadoPresurtido"))
                _NombreEstadoPresurtido = IIf(Tabla.Rows(0).IsNull("NombreEstadoPresurtido"), Nothing, Tabla.Rows(0)("NombreEstadoPresurtido"))
                IDEstadoEmpaque = IIf(Tabla.Rows(0).IsNull("IDEstadoEmpaque"), Nothing, Tabla.Rows(0)("IDEstadoEmpaque"))
                _NombreEstadoEmpaque = IIf(Tabla.Rows(0).IsNull("NombreEstadoEmpaque"), Nothing, Tabla.Rows(0)("NombreEstadoEmpaque"))
                Placas = IIf(Tabla.Rows(0).IsNull("Placas"), Nothing, Tabla.Rows(0)("Placas"))
                NumeroEconomico = IIf(Tabla.Rows(0).IsNull("NumeroEconomico"), Nothing, Tabla.Rows(0)("NumeroEconomico"))
                Peso = IIf(Tabla.Rows(0).IsNull("Peso"), Nothing, Tabla.Rows(0)("Peso"))
                Volumen = IIf(Tabla.Rows(0).IsNull("Volumen"), Nothing, Tabla.Rows(0)("Volumen"))
                CargaPiso = IIf(Tabla.Rows(0).IsNull("CargaPiso"), Nothing, Tabla.Rows(0)("CargaPiso"))
                CargaCamion = IIf(Tabla.Rows(0).IsNull("CargaCamion"), Nothing, Tabla.Rows(0)("CargaCamion"))
                AplicaSurtidoConsolidado = IIf(Tabla.Rows(0).IsNull("AplicaSurtidoConsolidado"), Nothing, Tabla.Rows(0)("AplicaSurtidoConsolidado"))
                CierraEmbarqueAutomatico = IIf(Tabla.Rows(0).IsNull("CierraEmbarqueAutomatico"), Nothing, Tabla.Rows(0)("CierraEmbarqueAutomatico"))
                FactorPeso = IIf(Tabla.Rows(0).IsNull("FactorPeso"), Nothing, Tabla.Rows(0)("FactorPeso"))
                FactorVolumen = IIf(Tabla.Rows(0).IsNull("FactorVolumen"), Nothing, Tabla.Rows(0)("FactorVolumen"))
                MultipleAnden = IIf(Tabla.Rows(0).IsNull("MultipleAnden"), Nothing, Tabla.Rows(0)("MultipleAnden"))
                Observacion = IIf(Tabla.Rows(0).IsNull("Observacion"), Nothing, Tabla.Rows(0)("Observacion"))
                Nota1 = IIf(Tabla.Rows(0).IsNull("Nota1"), Nothing, Tabla.Rows(0)("Nota1"))
                Nota2 = IIf(Tabla.Rows(0).IsNull("Nota2"), Nothing, Tabla.Rows(0)("Nota2"))
                LiberaTareasSecuencias = IIf(Tabla.Rows(0).IsNull("LiberaTareasSecuencias"), Nothing, Tabla.Rows(0)("LiberaTareasSecuencias"))

            Else
                ' An empty result counts as an error, so callers that test only _Err also catch
                ' "no record".
                _Err = True
                _ErrorStr = "No se encuentra ningún registro con las condiciones indicadas"
            End If
        End If
        ' Tabla is assigned only when no error occurred, so it may still be Nothing here, hence
        ' the separate check before disposing.
        If Not Datos Is Nothing Then
            Datos.Dispose()
            Datos = Nothing
        End If
        If Not Tabla Is Nothing Then
            Tabla.Dispose()
            Tabla = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Builds the general detail search. Filters are added only for IDEmbarque, IDDetalleEmbarque,
    ''' IDBodega and IDAnden when they are set. It returns the DataSet from SeleccionaDB under the
    ''' table name "DetalleEmbarque" and records its error state.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        CadenaOuter()
        ' DB is declared as Object, and Option Strict Off allows late binding, so SeleccionaDB,
        ' CampoDB, Err and ErrorStr are resolved only at run time.
        Dim DB As Object = TipoDB("strConnSQL")
        Dim strInstruccionSQL As String = " SELECT DE.IDEmbarque,DE.IDDetalleEmbarque,"

        strInstruccionSQL &= " DE.IDEstadoEmbarque,EE.Nombre as NombreEstadoembarque,"
        strInstruccionSQL &= " DE.IDTipoAgrupacion, TA.Nombre as NombreTipoAgrupacion,"
        strInstruccionSQL &= " DE.IDTipoTransporte,TT.Nombre as NombreTipoTransporte,"
        strInstruccionSQL &= " DE.IDUnidadTransporte,UT.Nombre as NombreUnidadTransporte,"
        strInstruccionSQL &= " DE.IDRecepcionTransporte,DE.IDBodega,B.Nombre as NombreBodega,"
        strInstruccionSQL &= " DE.IDAnden, A.Nombre as NombreAnden,"
        strInstruccionSQL &= " DE.IDTipoSecuenciaCarga,TSC.Nombre as NombreTipoSecuenciaCarga, "
        strInstruccionSQL &= " DE.IDUbicacion,U.IDNave,U.IDArea,U.IDSector,U.IDPasillo,U.IDLado,U.PosX,U.PosY,U.Capacidad,"
        strInstruccionSQL &= " DE.IDEstadoSurtido,ES.nombre as NombreEstadoSurtido,"
        strInstruccionSQL &= " DE.IDEstadoCarga, EC.Nombre as NombreEstadoCarga,"
        strInstruccionSQL &= " DE.IDEstadoPresurtido, EP.nombre as NombreEstadoPresurtido,"
        strInstruccionSQL &= " DE.IDEstadoEmpaque, EEmp.Nombre as NombreEstadoEmpaque,"
        strInstruccionSQL &= " DE.IDTipoCargaCamion, TCC.Nombre as NombreTipoCargaCamion,"
        strInstruccionSQL &= " DE.Placas,DE.NumeroEconomico,DE.Peso,DE.Volumen,"
        strInstruccionSQL &= " DE.CargaPiso,DE.CargaCamion,DE.AplicaSurtidoConsolidado,DE.CierraEmbarqueAutomatico,"
        strInstruccionSQL &= " DE.FactorPeso,DE.FactorVolumen,DE.MultipleAnden,"
        strInstruccionSQL &= " DE.Observacion, DE.Nota1, DE.Nota2, DE.LiberaTareasSecuencias"

        ' The comma-listed tables act as inner joins through the WHERE conditions below. A detail
        ' whose shipment, shipment state or grouping type is missing is therefore excluded.
        ' DetalleEmbarque must stay last in this list, because the LEFT JOIN ON clauses that
        ' follow can only refer to DE.
        strInstruccionSQL &= " FROM Embarque E,EstadoEmbarque EE,TipoAgrupacion TA, DetalleEmbarque DE "
        ' LEFT JOINs keep the detail row when an optional lookup has no match; the joined name
        ' columns then come back NULL.
        strInstruccionSQL &= " LEFT JOIN TipoTransporte TT ON TT.IDTipoTransporte = DE.IDTipoTransporte "
        strInstruccionSQL &= " LEFT JOIN UnidadTransporte UT ON UT.IDUnidadTransporte = DE.IDUnidadTransporte "
        strInstruccionSQL &= " LEFT JOIN Bodega B ON B.IDBodega = DE.IDBodega "
        ' Dock and location rows are keyed by warehouse plus their own ID, so both columns must
        ' match.
        strInstruccionSQL &= " LEFT JOIN Anden A ON A.IDBodega = DE.IDBodega AND A.IDAnden = DE.IDAnden "
        strInstruccionSQL &= " LEFT JOIN Ubicacion U ON U.IDBodega = DE.IDBodega AND U.IDUbicacion = DE.IDUbicacion "
        strInstruccionSQL &= " LEFT JOIN TipoSecuenciaCarga TSC ON TSC.IDTipoSecuenciaCarga = DE.IDTipoSecuenciaCarga "
        strInstruccionSQL &= " LEFT JOIN EstadoSurtido ES ON ES.IDEstadoSurtido = DE.IDEstadoSurtido "
        strInstruccionSQL &= " LEFT JOIN EstadoCarga EC ON EC.IDEstadoCarga = DE.IDEstadoCarga "
        strInstruccionSQL &= " LEFT JOIN EstadoPresurtido EP ON EP.IDEstadoPresurtido = DE.IDEstadoPresurtido "
        strInstruccionSQL &= " LEFT JOIN EstadoEmpaque EEmp ON EEmp.IDEstadoEmpaque = DE.IDEstadoEmpaque "
        strInstruccionSQL &= " LEFT JOIN TipoCargaCamion TCC ON TCC.IDTipoCargaCamion = DE.IDTipoCargaCamion "

        strInstruccionSQL &= " WHERE DE.IDEmbarque = E.IDEmbarque"
        strInstruccionSQL &= " AND DE.IDEstadoEmbarque = EE.IDEstadoEmbarque"
        strInstruccionSQL &= " AND DE.IDTipoAgrupacion = TA.IDTipoAgrupacion"

        ' Comparing with Nothing treats an empty string as unset, and a numeric 0 as unset. For
        ' example, IDBodega = 0 adds no filter, while IDBodega = 5 appends " AND DE.IDBodega = 5".
        If IDEmbarque <> Nothing Then
            ' Single quotes are doubled inside the literal, so A'1 becomes 'A''1'.
            strInstruccionSQL &= " AND DE.IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'"
        End If

        If IDDetalleEmbarque <> Nothing Then
            ' Numeric filters are appended unquoted using ToString.
            strInstruccionSQL &= " AND DE.IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
        End If

        If IDBodega <> Nothing Then
            strInstruccionSQL &= " AND DE.IDBodega = " & IDBodega.ToString
        End If

        If IDAnden <> Nothing Then
            strInstruccionSQL &= " AND DE.IDAnden = " & IDAnden.ToString
        End If

        ' The direction is trimmed and upper-cased, so " desc " becomes "DESC". Nothing becomes an
        ' empty string, which fails the check below.
        Dim DireccionOrden As String = UCase(Trim(CStr(TipoOrdena)))
        ' If the field or the direction is missing, or the direction is anything other than ASC or
        ' DESC, it falls back to ordering by shipment and then detail number.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Or (DireccionOrden <> "ASC" And DireccionOrden <> "DESC") Then
            strInstruccionSQL &= " ORDER BY DE.IDEmbarque,DE.IDDetalleEmbarque"
        Else
            ' The caller's field list is bracket-quoted, so it is used only as column identifiers,
            ' and the direction can only be ASC or DESC.
            strInstruccionSQL &= " ORDER BY " & _IdentificadorOrden(CStr(CampoOrdena)) & " " & DireccionOrden
        End If

        ' In a transaction the shared Comando is passed so the read runs on that command.
        If _EsTransaccion Then
            _SeleccionaBuscaGeneral = DB.SeleccionaDB(strInstruccionSQL, "DetalleEmbarque", Comando)
        Else
            _SeleccionaBuscaGeneral = DB.SeleccionaDB(strInstruccionSQL, "DetalleEmbarque")
        End If

        ' Errors are copied to the object's state rather than thrown, so callers must check _Err
        ' before using the returned DataSet.
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        DB = Nothing

    End Function
    ''' <summary>
    ''' Wraps each dotted part of each comma-separated name in brackets and doubles any closing
    ''' bracket. For example, "DE.Peso, Volumen" becomes "[DE].[Peso],[Volumen]" and "a]b" becomes
    ''' "[a]]b]". Surrounding spaces are trimmed.
    ''' </summary>
    Private Function _IdentificadorOrden(ByVal Campo As String) As String
        Dim Columnas As String() = Campo.Split(","c)
        For c As Integer = 0 To Columnas.Length - 1
            Dim Nombres As String() = Columnas(c).Trim().Split("."c)
            For i As Integer = 0 To Nombres.Length - 1
                Nombres(i) = "[" & Nombres(i).Trim().Replace("]", "]]") & "]"
            Next
            Columnas(c) = String.Join(".", Nombres)
        Next
        Return String.Join(",", Columnas)
    End Function
    ''' <summary>
    ''' Returns True when the SurtidoDestinoAutomatico query finds no rows and False when it finds
    ''' any. If the query reports an error, neither branch runs and the function returns its
    ''' default, False.
    ''' </summary>
    Private Function _SurtidoDestinoAutomatico() As Boolean
        Dim Datos As DataSet = _Selecciona(TipoConsulta.SurtidoDestinoAutomatico)
        Dim Tabla As DataTable

        If Not _Err Then
            Tabla = Datos.Tables(0)
            If Tabla.Rows.Count > 0 Then
                _SurtidoDestinoAutomatico = False
            Else
                _SurtidoDestinoAutomatico = True
            End If
        End If
        If Not Datos Is Nothing Then
            Datos.Dispose()
            Datos = Nothing
        End If
        If Not Tabla Is Nothing Then
            Tabla.Dispose()
            Tabla = Nothing
        End If
    End Function
#End Region
#Region " Modificacion "
    ''' <summary>
    ''' Returns the highest detail number stored for the current IDEmbarque, with the shipment ID
    ''' quoted the same way as in the search.
    ''' </summary>
    Private Function _Maximo() As Long
        Dim strCodigo As String
        Dim DB As Object = TipoDB("strConnSQL")
        Dim strInstruccionSQL As String = "Select Max(IDDetalleEmbarque) From DetalleEmbarque"

        strInstruccionSQL &= " WHERE IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'"

        If _EsTransaccion Then
            strCodigo = DB.CampoDB(strInstruccionSQL, Comando)
        Else
            strCodigo = DB.CampoDB(strInstruccionSQL)
        End If

        ' Val turns an empty or non-numeric result into 0, for example when the shipment has no
        ' details yet. The value is taken before the error state is copied, so a 0 is meaningful
        ' only when _Err is False.
        _Maximo = Val(strCodigo)
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
        DB = Nothing

    End Function
#End Region
#Region " Otros "
    ''' <summary>
    ''' Translates a combo-box index into a column name. "General" covers indexes 0 to 23, and
    ''' "Monitoreo" covers a shorter list of 0 to 5, so the same index maps to different columns.
    ''' For example, 3 gives IDTipoAgrupacion under General and Placas under Monitoreo. An unknown
    ''' Tipo or an out-of-range index returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal Tipo As String = "General") As String

        Select Case Tipo
            Case "General"
                Select Case Seleccion
                    Case 0
                        _ComboSeleccion = "IDEmbarque"
                    Case 1
                        _ComboSeleccion = "IDDetalleEmbarque"
                    Case 2
                        _ComboSeleccion = "IDEstadoEmbarque"
                    Case 3
                        _ComboSeleccion = "IDTipoAgrupacion"
                    Case 4
                        _ComboSeleccion = "IDTipoTransporte"
                    Case 5
                        _ComboSeleccion = "IDUnidadTransporte"
                    Case 6
                        _ComboSeleccion = "IDRecepcionTransporte"
                    Case 7
                        _ComboSeleccion = "IDBodega"
                    Case 8
                        _ComboSeleccion = "IDAnden"
                    Case 9
                        _ComboSeleccion = "IDTipoSecuenciaCarga"
                    Case 10
                        _ComboSeleccion = "IDUbicacion"
                    Case 11
                        _ComboSeleccion = "IDEstadoSurtido"
                    Case 12
                        _ComboSeleccion = "IDEstadoCarga"
                    Case 13
                        _ComboSeleccion = "IDEstadoPresurtido"
                    Case 14
                        _ComboSeleccion = "IDEstadoEmpaque"
                    Case 15
                        _ComboSeleccion = "Placas"
                    Case 16
                        _ComboSeleccion = "NumeroEconomico"
                    Case 17
                        _ComboSeleccion = "Peso"
                    Case 18
                        _ComboSeleccion = "Volumen"
                    Case 19
                        _ComboSeleccion = "CargaPiso"
                    Case 20
                        _ComboSeleccion = "CargaCamion"
                    Case 21
                        _ComboSeleccion = "FactorPeso"
                    Case 22
                        _ComboSeleccion = "FactorVolumen"
                    Case 23
                        _ComboSeleccion = "MultipleAnden"
                End Select
            Case "Monitoreo"
                Select Case Seleccion
                    Case 0
                        _ComboSeleccion = "IDEmbarque"
                    Case 1
                        _ComboSeleccion = "IDDetalleEmbarque"
                    Case 2
                        _ComboSeleccion = "IDAnden"
                    Case 3
                        _ComboSeleccion = "Placas"
                    Case 4
                        _ComboSeleccion = "Peso"
                    Case 5
                        _ComboSeleccion = "Volumen"

                End Select

        End Select

    End Function
    ''' <summary>
    ''' Only builds the count query text for the full two-part key and does not run it; the count
    ''' comes back in the column nRegistros. For example, IDEmbarque "E1" with IDDetalleEmbarque 3
    ''' yields "... WHERE IDEmbarque = 'E1' AND IDDetalleEmbarque = 3".
    ''' </summary>
    Private Function _CuentaPorLlave() As String

        _CuentaPorLlave = " SELECT Count(*) AS nRegistros"
        _CuentaPorLlave &= " FROM DetalleEmbarque"
        _CuentaPorLlave &= " WHERE IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'"
        ' Unlike the search filters, the detail number is always appended, so an unset numeric
        ' value produces a condition on 0.
        _CuentaPorLlave &= " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
    End Function

#End Region

#End Region

End Class
