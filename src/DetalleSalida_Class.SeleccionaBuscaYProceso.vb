' Reads DetalleSalida rows together with the names from their lookup tables and loads a single row
' into this object's properties. _SeleccionaBusca and _SeleccionaBuscaEmbarque share one column
' list and one set of joins, and differ only in their WHERE and ORDER BY clauses. Each gets its
' connection object from TipoDB and calls CadenaOuter before building any SQL. Each then runs the
' query on the transaction command, the open connection or a new one, in that order of preference,
' and copies the connection's Err and ErrorStr into _Err and _ErrorStr. _SeleccionaProceso takes
' the DataSet from _SeleccionaLlave and copies its first row into the properties, or sets _Err
' when no row is found.
Option Strict Off
Option Explicit On

Imports System
Imports System.Web
Imports System.Data
Imports System.Math
Imports Microsoft.VisualBasic


Partial Public Class DetalleSalida_Class
    Inherits EntidadGenerica_Class

    'Campos calculados
   
    Private Function _SeleccionaBusca() As DataSet
        ' The connection is held as Object under Option Strict Off, so SeleccionaDB, Err and
        ' ErrorStr are bound late and resolved only at run time.
        Dim cnConexion As Object = TipoDB("strConnSQL")

        CadenaOuter()

        ' Compania and Producto are INNER JOINs, so a detail row whose IDCompania, or IDCompania
        ' plus IDProducto, has no match is dropped. Every other lookup is a LEFT OUTER JOIN, and a
        ' missing lookup gives NULL names. UnidadProducto joins through Pr, not through DS.
        Dim strSelect As String = " SELECT IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,DS.IDCompania," & _
         " C.Nombre NombreCompania,DS.IDProducto,Pr.Nombre NombreProducto,DS.IDTipoContenedor," & _
         " TC.Nombre NombreTipoContenedor,Lote,IDTipoLote,UnidadXCaja,CajaXConjunto,DS.IDMotivoCancelacion," & _
         " MC.Nombre NombreMotivoCancelacion,DS.IDEstadoCalidad,ECal.Nombre NombreEstadoCalidad," & _
         " DS.IDEstadoAsignacion,EA.Nombre NombreEstadoAsignacion,DS.IDEstadoSurtido," & _
         " ES.Nombre NombreEstadoSurtido,DS.IDEstadoEmpaque,EE.Nombre NombreEstadoEmpaque," & _
         " DS.IDEstadoCarga,EC.Nombre NombreEstadoCarga,DS.IDProcedencia,P.Nombre NombreProcedencia," & _
         " IDEmbarque,IDDetalleEmbarque,SecuenciaCarga,CantidadImportada,CantidadRequerida,CantidadAsignada," & _
         " CantidadXPresurtir,CantidadPresurtida,CantidadSurtida,CantidadEmpacada,CantidadCargada," & _
         " DS.EtiquetaMaestra, DS.Observacion, DS.Nota1, DS.Nota2, UP.IDUnidadMedidaSalida" & _
         " FROM DetalleSalida AS DS INNER JOIN" & _
         " Compania AS C ON DS.IDCompania = C.IDCompania INNER JOIN" & _
         " Producto AS Pr ON DS.IDCompania = Pr.IDCompania AND DS.IDProducto = Pr.IDProducto LEFT OUTER JOIN" & _
         " TipoContenedor AS TC ON DS.IDTipoContenedor = TC.IDTipoContenedor LEFT OUTER JOIN" & _
         " MotivoCancelacion AS MC ON DS.IDMotivoCancelacion = MC.IDMotivoCancelacion LEFT OUTER JOIN" & _
         " EstadoCalidad AS ECal ON DS.IDEstadoCalidad = ECal.IDEstadoCalidad LEFT OUTER JOIN" & _
         " EstadoAsignacion AS EA ON DS.IDEstadoAsignacion = EA.IDEstadoAsignacion LEFT OUTER JOIN" & _
         " EstadoSurtido AS ES ON DS.IDEstadoSurtido = ES.IDEstadoSurtido LEFT OUTER JOIN" & _
         " EstadoEmpaque AS EE ON DS.IDEstadoEmpaque = EE.IDEstadoEmpaque LEFT OUTER JOIN" & _
         " EstadoCarga AS EC ON DS.IDEstadoCarga = EC.IDEstadoCarga LEFT OUTER JOIN" & _
         " Procedencia AS P ON DS.IDProcedencia = P.IDProcedencia LEFT OUTER JOIN" & _
         " UnidadProducto AS UP ON Pr.IDUnidadProducto = UP.IDUnidadProducto"
        
        ' This filter is always applied. Single quotes are doubled so the value stays inside the
        ' literal: A'B is written as 'A''B'.
        strSelect += " WHERE IDDocumentoSalida = '" & Replace(IDDocumentoSalida, "'", "''") & "'"

        ' Only the "IDDocumentoSalida" search field adds a condition, and it is joined with AND to
        ' the fixed document filter above. Any other CampoBusca leaves the query unchanged.
        Select Case CampoBusca
            Case "IDDocumentoSalida"
                strSelect += " AND IDDocumentoSalida = '" & Replace(ValorBusca, "'", "''") & "'"
        End Select

        ' A VB string compared with = Nothing is also true for "". An empty or missing sort column
        ' or direction therefore falls back to key order.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSelect += " ORDER BY IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida"
        Else
            ' Only "DESC" in any letter case, with any surrounding spaces, gives DESC. Every other
            ' direction value becomes ASC. The column name goes through _ColumnaOrden so it is
            ' emitted as a bracketed identifier.
            strSelect += " ORDER BY " & _ColumnaOrden(CampoOrdena) & " " & IIf(UCase(Trim(TipoOrdena)) = "DESC", "DESC", "ASC")
        End If

        ' An active transaction takes precedence over an open connection. With neither,
        ' SeleccionaDB is called without a third argument.
        If _EsTransaccion Then
            _SeleccionaBusca = cnConexion.SeleccionaDB(strSelect, "DetalleSalida", Comando)
        ElseIf _ConConexion Then
            _SeleccionaBusca = cnConexion.SeleccionaDB(strSelect, "DetalleSalida", Conexion)
        Else
            _SeleccionaBusca = cnConexion.SeleccionaDB(strSelect, "DetalleSalida")
        End If
        ' Callers are expected to test _Err after the call; the returned DataSet is passed through
        ' as SeleccionaDB gave it.
        _Err = cnConexion.Err
        _ErrorStr = cnConexion.ErrorStr
    End Function
   
    ''' <summary>
    ''' Turns a possibly dotted column name into bracket-quoted parts. "DS.[Lote]" splits into "DS"
    ''' and "[Lote]", the existing brackets are removed, and the result is "[DS].[Lote]". A dot
    ''' inside brackets is still treated as a separator, and an empty input gives "[]".
    ''' </summary>
    Private Shared Function _ColumnaOrden(ByVal strCampo As String) As String
        Dim arrPartes() As String = Trim(strCampo).Split("."c)
        For i As Integer = 0 To arrPartes.Length - 1
            Dim strParte As String = Trim(arrPartes(i))
            ' A part that is already bracketed is unwrapped once and its doubled "]]" is undone.
            ' Quoting it again then does not produce nested brackets.
            If strParte.Length >= 2 AndAlso strParte.StartsWith("[") AndAlso strParte.EndsWith("]") Then
                strParte = strParte.Substring(1, strParte.Length - 2).Replace("]]", "]")
            End If
            ' Each "]" is doubled before the part is wrapped, so the name cannot close the
            ' identifier early: "a]b" becomes "[a]]b]".
            arrPartes(i) = "[" & Replace(strParte, "]", "]]") & "]"
        Next
        Return String.Join(".", arrPartes)
    End Function

    ''' <summary>
    ''' Uses the same columns and joins as _SeleccionaBusca, but narrows by shipment instead of by
    ''' CampoBusca and always sorts by key.
    ''' </summary>
    Private Function _SeleccionaBuscaEmbarque() As DataSet
        Dim cnConexion As Object = TipoDB("strConnSQL")

        CadenaOuter()

        Dim strSelect As String = " SELECT IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,DS.IDCompania," & _
         " C.Nombre NombreCompania,DS.IDProducto,Pr.Nombre NombreProducto,DS.IDTipoContenedor," & _
         " TC.Nombre NombreTipoContenedor,Lote,IDTipoLote,UnidadXCaja,CajaXConjunto,DS.IDMotivoCancelacion," & _
         " MC.Nombre NombreMotivoCancelacion,DS.IDEstadoCalidad,ECal.Nombre NombreEstadoCalidad," & _
         " DS.IDEstadoAsignacion,EA.Nombre NombreEstadoAsignacion,DS.IDEstadoSurtido," & _
         " ES.Nombre NombreEstadoSurtido,DS.IDEstadoEmpaque,EE.Nombre NombreEstadoEmpaque," & _
         " DS.IDEstadoCarga,EC.Nombre NombreEstadoCarga,DS.IDProcedencia,P.Nombre NombreProcedencia," & _
         " IDEmbarque,IDDetalleEmbarque,SecuenciaCarga,CantidadImportada,CantidadRequerida,CantidadAsignada," & _
         " CantidadXPresurtir,CantidadPresurtida,CantidadSurtida,CantidadEmpacada,CantidadCargada," & _
         " DS.EtiquetaMaestra, DS.Observacion, DS.Nota1, DS.Nota2, UP.IDUnidadMedidaSalida" & _
         " FROM DetalleSalida AS DS INNER JOIN" & _
         " Compania AS C ON DS.IDCompania = C.IDCompania INNER JOIN" & _
         " Producto AS Pr ON DS.IDCompania = Pr.IDCompania AND DS.IDProducto = Pr.IDProducto LEFT OUTER JOIN" & _
         " TipoContenedor AS TC ON DS.IDTipoContenedor = TC.IDTipoContenedor LEFT OUTER JOIN" & _
         " MotivoCancelacion AS MC ON DS.IDMotivoCancelacion = MC.IDMotivoCancelacion LEFT OUTER JOIN" & _
         " EstadoCalidad AS ECal ON DS.IDEstadoCalidad = ECal.IDEstadoCalidad LEFT OUTER JOIN" & _
         " EstadoAsignacion AS EA ON DS.IDEstadoAsignacion = EA.IDEstadoAsignacion LEFT OUTER JOIN" & _
         " EstadoSurtido AS ES ON DS.IDEstadoSurtido = ES.IDEstadoSurtido LEFT OUTER JOIN" & _
         " EstadoEmpaque AS EE ON DS.IDEstadoEmpaque = EE.IDEstadoEmpaque LEFT OUTER JOIN" & _
         " EstadoCarga AS EC ON DS.IDEstadoCarga = EC.IDEstadoCarga LEFT OUTER JOIN" & _
         " Procedencia AS P ON DS.IDProcedencia = P.IDProcedencia LEFT OUTER JOIN" & _
         " UnidadProducto AS UP ON Pr.IDUnidadProducto = UP.IDUnidadProducto"

        strSelect += " WHERE IDDocumentoSalida = '" & Replace(IDDocumentoSalida, "'", "''") & "'"

        ' The filter is skipped when IDEmbarque is Nothing or "". Otherwise it is quoted with its
        ' single quotes doubled.
        If IDEmbarque <> Nothing Then
            strSelect += " AND DS.IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'"
        End If

        If IDDetalleEmbarque <> Nothing Then
            ' IDDetalleEmbarque is appended without quotes, so it reaches the SQL as a bare value.
            ' The condition is skipped when the value compares equal to Nothing.
            strSelect += " AND DS.IDDetalleEmbarque = " & IDDetalleEmbarque
        End If

        ' The order is fixed here; CampoOrdena and TipoOrdena are not consulted.
        strSelect += " ORDER BY IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida"

        If _EsTransaccion Then
            _SeleccionaBuscaEmbarque = cnConexion.SeleccionaDB(strSelect, "DetalleSalida", Comando)
        ElseIf _ConConexion Then
            _SeleccionaBuscaEmbarque = cnConexion.SeleccionaDB(strSelect, "DetalleSalida", Conexion)
        Else
            _SeleccionaBuscaEmbarque = cnConexion.SeleccionaDB(strSelect, "DetalleSalida")
        End If
        _Err = cnConexion.Err
        _ErrorStr = cnConexion.ErrorStr
    End Function
  
    ''' <summary>
    ''' The key columns, IDCompania, IDProducto, their names, IDEstadoCalidad with its name, and
    ''' CantidadRequerida are read without a null check, so these columns must hold values. The
    ''' other fields map NULL to Nothing.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim dtsEntidad As DataSet = _SeleccionaLlave()
        Dim dttEntidad As DataTable

        ' When _SeleccionaLlave reported an error, the table is never read and dttEntidad stays
        ' Nothing.
        If Not _Err Then

            dttEntidad = dtsEntidad.Tables(0)

            If dttEntidad.Rows.Count > 0 Then
                IDDocumentoSalida = dttEntidad.Rows(0)("IDDocumentoSalida")
                IDDetalleSalida = dttEntidad.Rows(0)("IDDetalleSalida")
                IDSubDetalleSalida = dttEntidad.Rows(0)("IDSubDetalleSalida")
                IDCompania = dttEntidad.Rows(0)("IDCompania")
                _NombreCompania = dttEntidad.Rows(0)("NombreCompania")
                IDProducto = dttEntidad.Rows(0)("IDProducto")
                _NombreProducto = dttEntidad.Rows(0)("NombreProducto")
                ' IIf evaluates both branches, but reading a NULL column only yields DBNull, which
                ' is discarded. Assigning Nothing to a value-typed property stores that type's
                ' default.
                IDTipoContenedor = IIf(dttEntidad.Rows(0).IsNull("IDTipoContenedor"), Nothing, dttEntidad.Rows(0)("IDTipoContenedor"))
                _NombreTipoContenedor = IIf(dttEntidad.Rows(0).IsNull("NombreTipoContenedor"), Nothing, dttEntidad.Rows(0)("NombreTipoContenedor"))
                Lote = IIf(dttEntidad.Rows(0).IsNull("Lote"), Nothing, dttEntidad.Rows(0)("Lote"))
                IDTipoLote = IIf(dttEntidad.Rows(0).IsNull("IDTipoLote"), Nothing, dttEntidad.Rows(0)("IDTipoLote"))
                UnidadXCaja = IIf(dttEntidad.Rows(0).IsNull("UnidadXCaja"), Nothing, dttEntidad.Rows(0)("UnidadXCaja"))
                CajaXConjunto = IIf(dttEntidad.Rows(0).IsNull("CajaXConjunto"), Nothing, dttEntidad.Rows(0)("CajaXConjunto"))
                IDMotivoCancelacion = IIf(dttEntidad.Rows(0).IsNull("IDMotivoCancelacion"), Nothing, dttEntidad.Rows(0)("IDMotivoCancelacion"))
                _NombreMotivoCancelacion = IIf(dttEntidad.Rows(0).IsNull("NombreMotivoCancelacion"), Nothing, dttEntidad.Rows(0)("NombreMotivoCancelacion"))
                IDEstadoCalidad = dttEntidad.Rows(0)("IDEstadoCalidad")
                _NombreEstadoCalidad = dttEntidad.Rows(0)("NombreEstadoCalidad")
                IDEstadoAsignacion = IIf(dttEntidad.Rows(0).IsNull("IDEstadoAsignacion"), Nothing, dttEntidad.Rows(0)("IDEstadoAsignacion"))
                _NombreEstadoAsignacion = IIf(dttEntidad.Rows(0).IsNull("NombreEstadoAsignacion"), Nothing, dttEntidad.Rows(0)("NombreEstadoAsignacion"))
                IDEstadoSurtido = IIf(dttEntidad.Rows(0).IsNull("IDEstadoSurtido"), Nothing, dttEntidad.Rows(0)("IDEstadoSurtido"))
                _NombreEstadoSurtido = IIf(dttEntidad.Rows(0).IsNull("NombreEstadoSurtido"), Nothing, dttEntidad.Rows(0)("NombreEstadoSurtido"))
                IDEstadoEmpaque = IIf(dttEntidad.Rows(0).IsNull("IDEstadoEmpaque"), Nothing, dttEntidad.Rows(0)("IDEstadoEmpaque"))
                _NombreEstadoEmpaque = IIf(dttEntidad.Rows(0).IsNull("NombreEstadoEmpaque"), Nothing, dttEntidad.Rows(0)("NombreEstadoEmpaque"))
                IDEstadoCarga = IIf(dttEntidad.Rows(0).IsNull("IDEstadoCarga"), Nothing, dttEntidad.Rows(0)("IDEstadoCarga"))
                _NombreEstadoCarga = IIf(dttEntidad.Rows(0).IsNull("NombreEstadoCarga"), Nothing, dttEntidad.Rows(0)("NombreEstadoCarga"))
                IDProcedencia = IIf(dttEntidad.Rows(0).IsNull("IDProcedencia"), Nothing, dttEntidad.Rows(0)("IDProcedencia"))
                _NombreProcedencia = IIf(dttEntidad.Rows(0).IsNull("NombreProcedencia"), Nothing, dttEntidad.Rows(0)("NombreProcedencia"))
                IDEmbarque = IIf(dttEntidad.Rows(0).IsNull("IDEmbarque"), Nothing, dttEntidad.Rows(0)("IDEmbarque"))
                IDDetalleEmbarque = IIf(dttEntidad.Rows(0).IsNull("IDDetalleEmbarque"), Nothing, dttEntidad.Rows(0)("IDDetalleEmbarque"))
                SecuenciaCarga = IIf(dttEntidad.Rows(0).IsNull("SecuenciaCarga"), Nothing, dttEntidad.Rows(0)("SecuenciaCarga"))
                CantidadImportada = IIf(dttEntidad.Rows(0).IsNull("CantidadImportada"), Nothing, dttEntidad.Rows(0)("CantidadImportada"))
                CantidadRequerida = dttEntidad.Rows(0)("CantidadRequerida")
                CantidadAsignada = IIf(dttEntidad.Rows(0).IsNull("CantidadAsignada"), Nothing, dttEntidad.Rows(0)("CantidadAsignada"))
                CantidadXPresurtir = IIf(dttEntidad.Rows(0).IsNull("CantidadXPresurtir"), Nothing, dttEntidad.Rows(0)("CantidadXPresurtir"))
                CantidadPresurtida = IIf(dttEntidad.Rows(0).IsNull("CantidadPresurtida"), Nothing, dttEntidad.Rows(0)("CantidadPresurtida"))
                CantidadSurtida = IIf(dttEntidad.Rows(0).IsNull("CantidadSurtida"), Nothing, dttEntidad.Rows(0)("CantidadSurtida"))
                CantidadEmpacada = IIf(dttEntidad.Rows(0).IsNull("CantidadEmpacada"), Nothing, dttEntidad.Rows(0)("CantidadEmpacada"))
                CantidadCargada = IIf(dttEntidad.Rows(0).IsNull("CantidadCargada"), Nothing, dttEntidad.Rows(0)("CantidadCargada"))
                EtiquetaMaestra = IIf(dttEntidad.Rows(0).IsNull("EtiquetaMaestra"), Nothing, dttEntidad.Rows(0)("EtiquetaMaestra"))
                Observacion = IIf(dttEntidad.Rows(0).IsNull("Observacion"), Nothing, dttEntidad.Rows(0)("Observacion"))
                Nota1 = IIf(dttEntidad.Rows(0).IsNull("Nota1"), Nothing, dttEntidad.Rows(0)("Nota1"))
                Nota2 = IIf(dttEntidad.Rows(0).IsNull("Nota2"), Nothing, dttEntidad.Rows(0)("Nota2"))
            Else
                ' The message ends with the key triple, for example "...IDSubdetalleSalida
                ' D1,2,3", so the missing row can be identified.
                _Err = True
                _ErrorStr = "Falta información en la entidad DetalleSalida para el IDDocumento,IDDetalleSalida,IDSubdetalleSalida "
                _ErrorStr &= IDDocumentoSalida & "," & IDDetalleSalida.ToString & "," & IDSubDetalleSalida.ToString
            End If
        End If

        ' Both objects are released whether or not the load succeeded. The Is Nothing checks cover
        ' the error path, where dttEntidad was never assigned.
        If Not dtsEntidad Is Nothing Then
            dtsEntidad.Dispose()
            dtsEntidad = Nothing
        End If
        If Not dttEntidad Is Nothing Then
            dttEntidad.Dispose()
            dttEntidad = Nothing
        End If
    End Sub

End Class
