' Reads TransConjunto records from the database in three ways: a general query whose condition
' comes from _CreaCondicion, a single-row lookup by the four key fields, and a prefix search with
' a caller-chosen sort. Each query method builds SQL text, runs it through the helper returned by
' General_Module.TipoDB, and copies that helper's Err and ErrorStr into _Err and _ErrorStr. When
' _EsTransaccion is set, the query goes through Comando so it takes part in the same transaction.
' _SeleccionaProceso runs the key lookup and copies the first row's columns into the object's
' properties and fields. It maps nullable columns to Nothing and flags an error when no row
' matches.
Option Explicit On
Imports System.Web.Mobile

'**************************************************************************************************************************************
Partial Public Class TransConjunto_Class
    Inherits ConjuntoGenerica_Class

    '-----------------------------------------------------------------------------------------------------------------------------

    '-----------------------------------------------------------------------------------------------------------------------------
    Private Function _Selecciona(ByVal OpcionConsulta As Integer) As DataSet
        ' TipoDB is declared as Object, so SeleccionaDB, Err and ErrorStr are bound at run time
        ' rather than checked when compiling.
        Dim TipoDB As Object = General_Module.TipoDB("strConnSQL")
        Dim Datos As DataSet
        Dim Sql As String

        Sql = General_Module.CadenaOuter

        ' _CreaCondicion receives the option and the text built so far, and returns the complete
        ' statement; the option values it accepts are decided there.
        Sql = _CreaCondicion(OpcionConsulta, Sql)

        ' With a transaction open, Comando is passed so the read sees the transaction's work;
        ' otherwise the helper is called without a command.
        If _EsTransaccion Then
            Datos = TipoDB.SeleccionaDB(Sql, "TransConjunto", Comando)
        Else
            Datos = TipoDB.SeleccionaDB(Sql, "TransConjunto")
        End If

        ' The error state is copied after every call, success included, so _Err always describes
        ' this last query; callers must test it before using the returned DataSet.
        _Err = TipoDB.Err
        _ErrorStr = TipoDB.ErrorStr

        Return Datos
    End Function

    '-----------------------------------------------------------------------------------------------------------------------------
    Private Function _SeleccionaLlave() As DataSet
        Dim TipoDB As Object = General_Module.TipoDB("strConnSQL")
        Dim Datos As DataSet
        Dim Sql As String


        Sql = General_Module.CadenaOuter


        '---------------------------------------------------------------------------------------------------
        Sql = " SELECT TC.IDConjunto, TC.FechaHora, TC.IDUsuario, TC.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion, TC.IDBodega, B.Nombre AS NombreBodega, "
        Sql &= " TC.IDCompania, Cia.Nombre AS NombreCompania, TC.IDTipoContenedor, TCon.Nombre AS NombreTipoContenedor, TC.IDContenedor, TC.IDDocumentoIngreso, "
        Sql &= " TC.IDDetalleIngreso, TC.IDDocumentoMovimientoInterno, TC.IDDocumentoSalida, TC.IDDetalleSalida, TC.IDSubDetalleSalida, EC.IDEstadoCalidad, "
        Sql &= " EC.Nombre AS NombreEstadoCalidad, TC.IDProducto, P.Nombre AS NombreProducto, TC.IDUnidadMedida, UM.Nombre AS NombreUnidadMedida, TC.IDUbicacion, "
        Sql &= " U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad, TC.IDRol, R.Nombre AS NombreRol, TC.IDEquipo, E.Nombre AS NombreEquipo, "
        Sql &= " TC.IDDestino, D.Nombre AS NombreDestino, TC.ConjuntoOrigen, TC.EtiquetaMaestra, TC.Posicion, TC.LoteInterno, TC.LoteFabricante, TC.LoteProveedor, "
        Sql &= " TC.CajaXConjunto, TC.UnidadXCaja, TC.Cantidad, TC.FechaReanalisis, TC.FechaCaducidad, TC.Observacion, TC.Nota1, TC.Nota2"
        ' The INNER JOINs drop any TransConjunto row whose type, warehouse, company, container
        ' type, quality state, product or unit has no match. The LEFT OUTER JOINs keep rows that
        ' have no location, role, equipment or destination, returning nulls that
        ' _SeleccionaProceso maps to Nothing.
        Sql &= " FROM TransConjunto AS TC INNER JOIN"
        Sql &= " TipoTransaccion AS TT ON TC.IDTipoTransaccion = TT.IDTipoTransaccion INNER JOIN"
        Sql &= " Bodega AS B ON TC.IDBodega = B.IDBodega INNER JOIN"
        Sql &= " Compania AS Cia ON TC.IDCompania = Cia.IDCompania INNER JOIN"
        Sql &= " TipoContenedor AS TCon ON TC.IDTipoContenedor = TCon.IDTipoContenedor INNER JOIN"
        Sql &= " EstadoCalidad AS EC ON TC.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN"
        ' Products are keyed by company and product together, so both columns must match.
        Sql &= " Producto AS P ON TC.IDCompania = P.IDCompania AND TC.IDProducto = P.IDProducto INNER JOIN"
        Sql &= " UnidadMedida AS UM ON TC.IDUnidadMedida = UM.IDUnidadMedida LEFT OUTER JOIN"
        ' Locations belong to a warehouse, so the join matches on IDBodega as well as IDUbicacion.
        Sql &= " Ubicacion AS U ON TC.IDBodega = U.IDBodega AND TC.IDUbicacion = U.IDUbicacion LEFT OUTER JOIN"
        Sql &= " Rol AS R ON TC.IDRol = R.IDRol LEFT OUTER JOIN"
        Sql &= " Equipo AS E ON TC.IDEquipo = E.IDEquipo LEFT OUTER JOIN"
        Sql &= " Destino AS D ON TC.IDDestino = D.IDDestino"

        ' The filter uses the current key properties; single quotes are doubled so a value such as
        ' AB'C becomes the literal 'AB''C'.
        Sql &= " WHERE TC.IDConjunto = '" & Replace(IDConjunto, "'", "''") & "'"
        ' No quotes are added here, so FormateaFechaHora must return the date and time already in
        ' literal form.
        Sql &= " AND TC.FechaHora = " & General_Module.FormateaFechaHora(FechaHora)
        ' IDTipoTransaccion is appended unquoted through ToString, so it is compared as a number.
        Sql &= " AND TC.IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'" & " AND TC.IDTipoTransaccion = " & IDTipoTransaccion.ToString

        If _EsTransaccion Then
            Datos = TipoDB.SeleccionaDB(Sql, "TransConjunto", Comando)
        Else
            Datos = TipoDB.SeleccionaDB(Sql, "TransConjunto")
        End If

        _Err = TipoDB.Err
        _ErrorStr = TipoDB.ErrorStr

        Return Datos
    End Function

    '-----------------------------------------------------------------------------------------------------------------------------
    Private Function _SeleccionaBusca() As DataSet
        Dim TipoDB As Object = General_Module.TipoDB("strConnSQL")
        Dim Datos As DataSet
        Dim Sql As String

        Sql = General_Module.CadenaOuter


        ' The search keeps only the transaction type and product joins plus the optional location,
        ' so it returns names for those two but not for warehouse, company or the other lookups.
        Sql = "SELECT TC.IDConjunto, TC.FechaHora, TC.IDUsuario, TC.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion, TC.IDBodega, TC.IDCompania, TC.IDTipoContenedor, "
        Sql &= " TC.IDContenedor, TC.IDDocumentoIngreso, TC.IDDetalleIngreso, TC.IDDocumentoMovimientoInterno, TC.IDDocumentoSalida, TC.IDDetalleSalida, "
        Sql &= " TC.IDSubDetalleSalida, TC.IDEstadoCalidad, TC.IDProducto, P.Nombre AS NombreProducto, TC.IDUnidadMedida, TC.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, "
        Sql &= " U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad, TC.IDRol, TC.IDEquipo, TC.IDDestino, TC.ConjuntoOrigen, TC.EtiquetaMaestra, TC.Posicion, TC.LoteInterno, "
        Sql &= " TC.LoteFabricante, TC.LoteProveedor, TC.CajaXConjunto, TC.UnidadXCaja, TC.Cantidad, TC.FechaReanalisis, TC.FechaCaducidad, TC.Observacion, TC.Nota1, "
        Sql &= " TC.Nota2"
        Sql &= " FROM TransConjunto AS TC INNER JOIN"
        Sql &= " TipoTransaccion AS TT ON TC.IDTipoTransaccion = TT.IDTipoTransaccion INNER JOIN"
        Sql &= " Producto AS P ON TC.IDCompania = P.IDCompania AND TC.IDProducto = P.IDProducto LEFT OUTER JOIN"
        Sql &= " Ubicacion AS U ON TC.IDBodega = U.IDBodega AND TC.IDUbicacion = U.IDUbicacion"
        ' The always-true condition lets each optional filter below begin with AND.
        Sql &= " WHERE 1 = 1"

        ' Only IDConjunto and IDUsuario are searchable; any other CampoBusca value adds no filter
        ' and returns every row. The match is by prefix, so ValorBusca "A1" gives LIKE 'A1%'.
        Select Case CampoBusca
            Case "IDConjunto"
                Sql &= " AND IDConjunto LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDUsuario"
                Sql &= " AND IDUsuario LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select

        ' The column name goes through _IdentificadorOrden. The direction is DESC only when
        ' TipoOrdena, trimmed and upper-cased, equals DESC, so " desc " sorts descending while
        ' "down" or an empty value sorts ascending.
        Sql &= " ORDER BY " & _IdentificadorOrden(CampoOrdena) & " " & IIf(UCase(Trim(TipoOrdena)) = "DESC", "DESC", "ASC")

        If _EsTransaccion Then
            Datos = TipoDB.SeleccionaDB(Sql, "TransConjunto", Comando)
        Else
            Datos = TipoDB.SeleccionaDB(Sql, "TransConjunto")
        End If

        _Err = TipoDB.Err
        _ErrorStr = TipoDB.ErrorStr

        Return Datos
    End Function

    '-----------------------------------------------------------------------------------------------------------------------------
    Private Function _IdentificadorOrden(ByVal Campo As String) As String
        ' Splitting on dots lets each part of a qualified name such as TC.FechaHora be bracketed
        ' separately.
        Dim Partes() As String = Trim(Campo).Split("."c)

        For i As Integer = 0 To Partes.Length - 1
            Dim Parte As String = Trim(Partes(i))
            ' A part already in brackets is unwrapped and its doubled ]] collapsed first, so it is
            ' not wrapped a second time.
            If Parte.Length >= 2 AndAlso Parte.StartsWith("[") AndAlso Parte.EndsWith("]") Then
                Parte = Parte.Substring(1, Parte.Length - 2).Replace("]]", "]")
            End If
            ' Any ] left inside is doubled before wrapping. For example, TC.FechaHora becomes
            ' [TC].[FechaHora], and [a]]b] unwraps to a]b and comes back as [a]]b]. An empty or
            ' Nothing Campo yields [].
            Partes(i) = "[" & Parte.Replace("]", "]]") & "]"
        Next

        Return String.Join(".", Partes)
    End Function

    '-----------------------------------------------------------------------------------------------------------------------------
    Private Sub _SeleccionaProceso()
        Dim Datos As DataSet
        Dim Tabla As DataTable


        ' The lookup uses IDConjunto, FechaHora, IDUsuario and IDTipoTransaccion as they stand, so
        ' the caller must set all four first.
        Datos = _SeleccionaLlave()

        ' If the query failed, no property is touched and the helper's error text stays in
        ' _ErrorStr.
        If Not _Err Then
            Tabla = Datos.Tables(0)
            ' Only the first row is read; matching on the full key is expected to give one row at
            ' most.
            If Tabla.Rows.Count > 0 Then
                ' Columns assigned directly get no DBNull check. The optional columns and those
                ' from left-joined tables are tested with IsNull and set to Nothing when null.
                IDConjunto = Tabla.Rows(0).Item("IDConjunto")
                FechaHora = Tabla.Rows(0).Item("FechaHora")
                IDTipoTransaccion = Tabla.Rows(0).Item("IDTipoTransaccion")
                _NombreTipoTransaccion = Tabla.Rows(0).Item("NombreTipoTransaccion")
                IDUsuario = Tabla.Rows(0).Item("IDUsuario")
                IDBodega = Tabla.Rows(0).Item("IDBodega")
                _NombreBodega = Tabla.Rows(0).Item("NombreBodega")
                IDCompania = Tabla.Rows(0).Item("IDCompania")
                _NombreCompania = Tabla.Rows(0).Item("NombreCompania")
                IDTipoContenedor = Tabla.Rows(0).Item("IDTipoContenedor")
                _NombreTipoContenedor = Tabla.Rows(0).Item("NombreTipoContenedor")
                IDContenedor = Tabla.Rows(0).Item("IDContenedor")
                IDDocumentoIngreso = Tabla.Rows(0).Item("IDDocumentoIngreso")
                IDDetalleIngreso = Tabla.Rows(0).Item("IDDetalleIngreso")
                ' IIf evaluates both branches, but Item on a null column returns DBNull without
                ' failing, and the IsNull test picks which value is stored.
                IDDocumentoMovimientoInterno = IIf(Tabla.Rows(0).IsNull("IDDocumentoMovimientoInterno"), Nothing, Tabla.Rows(0).Item("IDDocumentoMovimientoInterno"))
                IDDocumentoSalida = IIf(Tabla.Rows(0).IsNull("IDDocumentoSalida"), Nothing, Tabla.Rows(0).Item("IDDocumentoSalida"))
                IDDetalleSalida = IIf(Tabla.Rows(0).IsNull("IDDetalleSalida"), Nothing, Tabla.Rows(0).Item("IDDetalleSalida"))
                IDSubdetalleSalida = IIf(Tabla.Rows(0).IsNull("IDSubdetalleSalida"), Nothing, Tabla.Rows(0).Item("IDSubdetalleSalida"))
                IDEstadoCalidad = Tabla.Rows(0).Item("IDEstadoCalidad")
                _NombreEstadoCalidad = Tabla.Rows(0).Item("NombreEstadoCalidad")
                IDProducto = Tabla.Rows(0).Item("IDProducto")
                _NombreProducto = Tabla.Rows(0).Item("NombreProducto")
                IDUnidadMedida = IIf(Tabla.Rows(0).IsNull("IDUnidadMedida"), Nothing, Tabla.Rows(0).Item("IDUnidadMedida"))
                _NombreUnidadMedida = Tabla.Rows(0).Item("NombreUnidadMedida")
                IDUbicacion = IIf(Tabla.Rows(0).IsNull("IDUbicacion"), Nothing, Tabla.Rows(0).Item("IDUbicacion"))
                ' The location breakdown comes from the LEFT JOIN on Ubicacion, so all of these
                ' are null whenever the record has no location.
                _IDNave = IIf(Tabla.Rows(0).IsNull("IDNave"), Nothing, Tabla.Rows(0).Item("IDNave"))
                _IDArea = IIf(Tabla.Rows(0).IsNull("IDArea"), Nothing, Tabla.Rows(0).Item("IDArea"))
                _IDSector = IIf(Tabla.Rows(0).IsNull("IDSector"), Nothing, Tabla.Rows(0).Item("IDSector"))
                _IDPasillo = IIf(Tabla.Rows(0).IsNull("IDPasillo"), Nothing, Tabla.Rows(0).Item("IDPasillo"))
                _IDLado = IIf(Tabla.Rows(0).IsNull("IDLado"), Nothing, Tabla.Rows(0).Item("IDLado"))
                _PosX = IIf(Tabla.Rows(0).IsNull("PosX"), Nothing, Tabla.Rows(0).Item("PosX"))
                _PosY = IIf(Tabla.Rows(0).IsNull("PosY"), Nothing, Tabla.Rows(0).Item("PosY"))
                _Capacidad = IIf(Tabla.Rows(0).IsNull("Capacidad"), Nothing, Tabla.Rows(0).Item("Capacidad"))
                IDRol = IIf(Tabla.Rows(0).IsNull("IDRol"), Nothing, Tabla.Rows(0).Item("IDRol"))
                _NombreRol = IIf(Tabla.Rows(0).IsNull("NombreRol"), Nothing, Tabla.Rows(0).Item("NombreRol"))
                IDEquipo = IIf(Tabla.Rows(0).IsNull("IDEquipo"), Nothing, Tabla.Rows(0).Item("IDEquipo"))
                _NombreEquipo = IIf(Tabla.Rows(0).IsNull("NombreEquipo"), Nothing, Tabla.Rows(0).Item("NombreEquipo"))
                IDDestino = IIf(Tabla.Rows(0).IsNull("IDDestino"), Nothing, Tabla.Rows(0).Item("IDDestino"))
                _NombreDestino = IIf(Tabla.Rows(0).IsNull("NombreDestino"), Nothing, Tabla.Rows(0).Item("NombreDestino"))
                ConjuntoOrigen = IIf(Tabla.Rows(0).IsNull("ConjuntoOrigen"), Nothing, Tabla.Rows(0).Item("ConjuntoOrigen"))
                EtiquetaMaestra = IIf(Tabla.Rows(0).IsNull("EtiquetaMaestra"), Nothing, Tabla.Rows(0).Item("EtiquetaMaestra"))
                Posicion = Tabla.Rows(0).Item("Posicion")
                LoteInterno = Tabla.Rows(0).Item("LoteInterno")
                LoteFabricante = IIf(Tabla.Rows(0).IsNull("LoteFabricante"), Nothing, Tabla.Rows(0).Item("LoteFabricante"))
                LoteProveedor = IIf(Tabla.Rows(0).IsNull("LoteProveedor"), Nothing, Tabla.Rows(0).Item("LoteProveedor"))
                CajaXConjunto = Tabla.Rows(0).Item("CajaXConjunto")
                UnidadXCaja = Tabla.Rows(0).Item("UnidadXCaja")
                Cantidad = Tabla.Rows(0).Item("Cantidad")
                FechaReanalisis = IIf(Tabla.Rows(0).IsNull("FechaReanalisis"), Nothing, Tabla.Rows(0).Item("FechaReanalisis"))
                FechaCaducidad = Tabla.Rows(0).Item("FechaCaducidad")
                Observacion = IIf(Tabla.Rows(0).IsNull("Observacion"), Nothing, Tabla.Rows(0).Item("Observacion"))
                Nota1 = IIf(Tabla.Rows(0).IsNull("Nota1"), Nothing, Tabla.Rows(0).Item("Nota1"))
                Nota2 = IIf(Tabla.Rows(0).IsNull("Nota2"), Nothing, Tabla.Rows(0).Item("Nota2"))
            Else
                ' No matching row is reported as an error, with the IDConjunto in the message, so
                ' callers can tell it apart from a loaded record.
                _Err = True
                _ErrorStr = "Falta información en la entidad TransConjunto para el IDConjunto " & IDConjunto
            End If
        End If

        ' Datos is disposed only when it was returned. Tabla is assigned only on the success path
        ' and otherwise stays Nothing, so each release is guarded separately.
        If Datos IsNot Nothing Then
            Datos.Dispose()
            Datos = Nothing
        End If

        If Tabla IsNot Nothing Then
            Tabla.Dispose()
            Tabla = Nothing
        End If
    End Sub

    '-----------------------------------------------------------------------------------------------------------------------------
End Class
'**************************************************************************************************************************************
