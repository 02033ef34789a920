' Loads one DetalleEmbarque record through _SeleccionaLlave and copies the columns of its first
' row into this object's properties and private fields. Control depends on the shared _Err flag:
' the copy only runs when _Err is false after that call. An empty result instead sets _Err and
' _ErrorStr using the current IDEmbarque and IDDetalleEmbarque values. Either way, the DataSet and
' DataTable are disposed at the end, once their values have been read.
Imports Microsoft.VisualBasic
Imports System
Imports System.Web
Imports System.Data
Imports System.Data.SqlClient

Partial Public Class DetalleEmbarque_Class
    Inherits EntidadGenerica_Class


#Region "Variables Privadas"

    'Campos de Tablas
    'Datos de la Ubicacion Asignada


#End Region

#Region "Metodos"

    ''' <summary>
    ''' Only Rows(0) is read, so any further rows returned are ignored. On success _Err is not
    ''' touched here, so it keeps whatever value _SeleccionaLlave left, which the If below has
    ''' already found to be false.
    ''' </summary>
    Private Sub _SeleccionaProceso()

        'Seleccionar la llave primaria
        Dim dtsSelecciona As DataSet = _SeleccionaLlave()
        ' Declared outside the If so the cleanup at the end can test it. It stays Nothing when
        ' _Err is already true, so that Dispose call is skipped.
        Dim dtTabla As DataTable = Nothing
        'Validar si no hubo error al seleccionar
        If Not _Err Then
            'Procesar el resultado
            dtTabla = dtsSelecciona.Tables(0)
            'Validamos que la llave exista
            If dtTabla.Rows.Count > 0 Then
                'Campos de Tablas
                IDEmbarque = IIf(dtTabla.Rows(0).IsNull("IDEmbarque"), Nothing, dtTabla.Rows(0).Item("IDEmbarque"))
                ' Every column follows the same pattern: IsNull catches DBNull and yields Nothing.
                ' IIf evaluates both branches, so Item is read even for a null column, and its
                ' DBNull value is then discarded. If the target is a value type, Nothing becomes
                ' its default. For example, a NULL IDEstadoEmbarque becomes 0 if that property is
                ' an Integer.
                IDDetalleEmbarque = IIf(dtTabla.Rows(0).IsNull("IDDetalleEmbarque"), Nothing, dtTabla.Rows(0).Item("IDDetalleEmbarque"))
                IDEstadoEmbarque = IIf(dtTabla.Rows(0).IsNull("IDEstadoEmbarque"), Nothing, dtTabla.Rows(0).Item("IDEstadoEmbarque"))
                ' Descriptive names are written straight into underscore fields, while the
                ' matching ID columns go through the public members.
                _NombreEstadoEmbarque = IIf(dtTabla.Rows(0).IsNull("NombreEstadoEmbarque"), Nothing, dtTabla.Rows(0).Item("NombreEstadoEmbarque"))
                IDTipoAgrupacion = IIf(dtTabla.Rows(0).IsNull("IDTipoAgrupacion"), Nothing, dtTabla.Rows(0).Item("IDTipoAgrupacion"))
                _NombreTipoAgrupacion = IIf(dtTabla.Rows(0).IsNull("NombreTipoAgrupacion"), Nothing, dtTabla.Rows(0).Item("NombreTipoAgrupacion"))
                IDTipoTransporte = IIf(dtTabla.Rows(0).IsNull("IDTipoTransporte"), Nothing, dtTabla.Rows(0).Item("IDTipoTransporte"))
                _NombreTipoTransporte = IIf(dtTabla.Rows(0).IsNull("NombreTipoTransporte"), Nothing, dtTabla.Rows(0).Item("NombreTipoTransporte"))
                IDUnidadTransporte = IIf(dtTabla.Rows(0).IsNull("IDUnidadTransporte"), Nothing, dtTabla.Rows(0).Item("IDUnidadTransporte"))
                _NombreUnidadTransporte = IIf(dtTabla.Rows(0).IsNull("NombreUnidadTransporte"), Nothing, dtTabla.Rows(0).Item("NombreUnidadTransporte"))
                IDRecepcionTransporte = IIf(dtTabla.Rows(0).IsNull("IDRecepcionTransporte"), Nothing, dtTabla.Rows(0).Item("IDRecepcionTransporte"))
                IDBodega = IIf(dtTabla.Rows(0).IsNull("IDBodega"), Nothing, dtTabla.Rows(0).Item("IDBodega"))
                _NombreBodega = IIf(dtTabla.Rows(0).IsNull("NombreBodega"), Nothing, dtTabla.Rows(0).Item("NombreBodega"))
                IDAnden = IIf(dtTabla.Rows(0).IsNull("IDAnden"), Nothing, dtTabla.Rows(0).Item("IDAnden"))
                _NombreAnden = IIf(dtTabla.Rows(0).IsNull("NombreAnden"), Nothing, dtTabla.Rows(0).Item("NombreAnden"))
                IDTipoSecuenciaCarga = IIf(dtTabla.Rows(0).IsNull("IDTipoSecuenciaCarga"), Nothing, dtTabla.Rows(0).Item("IDTipoSecuenciaCarga"))
                _NombreTipoSecuenciaCarga = IIf(dtTabla.Rows(0).IsNull("NombreTipoSecuenciaCarga"), Nothing, dtTabla.Rows(0).Item("NombreTipoSecuenciaCarga"))
                IDUbicacion = IIf(dtTabla.Rows(0).IsNull("IDUbicacion"), Nothing, dtTabla.Rows(0).Item("IDUbicacion"))

                ' These location columns (nave, area, sector, pasillo, lado, position and
                ' capacity) only fill private fields. None of them is exposed as a settable member
                ' in this method.
                _IDNave = IIf(dtTabla.Rows(0).IsNull("IDNave"), Nothing, dtTabla.Rows(0).Item("IDNave"))
                _IDArea = IIf(dtTabla.Rows(0).IsNull("IDArea"), Nothing, dtTabla.Rows(0).Item("IDArea"))
                _IDSector = IIf(dtTabla.Rows(0).IsNull("IDSector"), Nothing, dtTabla.Rows(0).Item("IDSector"))
                _IDPasillo = IIf(dtTabla.Rows(0).IsNull("IDPasillo"), Nothing, dtTabla.Rows(0).Item("IDPasillo"))
                _IDLado = IIf(dtTabla.Rows(0).IsNull("IDLado"), Nothing, dtTabla.Rows(0).Item("IDLado"))
                ' PosX and PosY follow the same null rule, so a NULL coordinate becomes Nothing,
                ' not a missing value, once it reaches a numeric field.
                _PosX = IIf(dtTabla.Rows(0).IsNull("PosX"), Nothing, dtTabla.Rows(0).Item("PosX"))
                _PosY = IIf(dtTabla.Rows(0).IsNull("PosY"), Nothing, dtTabla.Rows(0).Item("PosY"))
                _Capacidad = IIf(dtTabla.Rows(0).IsNull("Capacidad"), Nothing, dtTabla.Rows(0).Item("Capacidad"))
                'Campos de Tablas
                IDEstadoSurtido = IIf(dtTabla.Rows(0).IsNull("IDEstadoSurtido"), Nothing, dtTabla.Rows(0).Item("IDEstadoSurtido"))
                ' The state columns come in ID and name pairs. Each ID goes to a public member and
                ' each name to a private field.
                _NombreEstadoSurtido = IIf(dtTabla.Rows(0).IsNull("NombreEstadoSurtido"), Nothing, dtTabla.Rows(0).Item("NombreEstadoSurtido"))
                IDEstadoCarga = IIf(dtTabla.Rows(0).IsNull("IDEstadoCarga"), Nothing, dtTabla.Rows(0).Item("IDEstadoCarga"))
                _NombreEstadoCarga = IIf(dtTabla.Rows(0).IsNull("NombreEstadoCarga"), Nothing, dtTabla.Rows(0).Item("NombreEstadoCarga"))
                IDEstadoPresurtido = IIf(dtTabla.Rows(0).IsNull("IDEstadoPresurtido"), Nothing, dtTabla.Rows(0).Item("IDEstadoPresurtido"))
                _NombreEstadoPresurtido = IIf(dtTabla.Rows(0).IsNull("NombreEstadoPresurtido"), Nothing, dtTabla.Rows(0).Item("NombreEstadoPresurtido"))
                IDEstadoEmpaque = IIf(dtTabla.Rows(0).IsNull("IDEstadoEmpaque"), Nothing, dtTabla.Rows(0).Item("IDEstadoEmpaque"))
                _NombreEstadoEmpaque = IIf(dtTabla.Rows(0).IsNull("NombreEstadoEmpaque"), Nothing, dtTabla.Rows(0).Item("NombreEstadoEmpaque"))
                IDTipoCargaCamion = IIf(dtTabla.Rows(0).IsNull("IDTipoCargaCamion"), Nothing, dtTabla.Rows(0).Item("IDTipoCargaCamion"))
                _NombreTipoCargaCamion = IIf(dtTabla.Rows(0).IsNull("NombreTipoCargaCamion"), Nothing, dtTabla.Rows(0).Item("NombreTipoCargaCamion"))
                ' Placas and NumeroEconomico are text columns. A NULL gives Nothing here rather
                ' than an empty string.
                Placas = IIf(dtTabla.Rows(0).IsNull("Placas"), Nothing, dtTabla.Rows(0).Item("Placas"))
                NumeroEconomico = IIf(dtTabla.Rows(0).IsNull("NumeroEconomico"), Nothing, dtTabla.Rows(0).Item("NumeroEconomico"))
                Peso = IIf(dtTabla.Rows(0).IsNull("Peso"), Nothing, dtTabla.Rows(0).Item("Peso"))
                Volumen = IIf(dtTabla.Rows(0).IsNull("Volumen"), Nothing, dtTabla.Rows(0).Item("Volumen"))
                CargaPiso = IIf(dtTabla.Rows(0).IsNull("CargaPiso"), Nothing, dtTabla.Rows(0).Item("CargaPiso"))
                CargaCamion = IIf(dtTabla.Rows(0).IsNull("CargaCamion"), Nothing, dtTabla.Rows(0).Item("CargaCamion"))
                ' If these flags are Boolean, a NULL column reads as False, so it can't be told
                ' apart from a stored false.
                AplicaSurtidoConsolidado = IIf(dtTabla.Rows(0).IsNull("AplicaSurtidoConsolidado"), Nothing, dtTabla.Rows(0).Item("AplicaSurtidoConsolidado"))
                CierraEmbarqueAutomatico = IIf(dtTabla.Rows(0).IsNull("CierraEmbarqueAutomatico"), Nothing, dtTabla.Rows(0).Item("CierraEmbarqueAutomatico"))
                ' If FactorPeso or FactorVolumen is numeric, a NULL factor arrives as 0. Code that
                ' divides or scales by it should expect that.
                FactorPeso = IIf(dtTabla.Rows(0).IsNull("FactorPeso"), Nothing, dtTabla.Rows(0).Item("FactorPeso"))
                FactorVolumen = IIf(dtTabla.Rows(0).IsNull("FactorVolumen"), Nothing, dtTabla.Rows(0).Item("FactorVolumen"))
                MultipleAnden = IIf(dtTabla.Rows(0).IsNull("MultipleAnden"), Nothing, dtTabla.Rows(0).Item("MultipleAnden"))
                Observacion = IIf(dtTabla.Rows(0).IsNull("Observacion"), Nothing, dtTabla.Rows(0).Item("Observacion"))
                Nota1 = IIf(dtTabla.Rows(0).IsNull("Nota1"), Nothing, dtTabla.Rows(0).Item("Nota1"))
                Nota2 = IIf(dtTabla.Rows(0).IsNull("Nota2"), Nothing, dtTabla.Rows(0).Item("Nota2"))
                ' This is the last column copied. A new column needs its own line in this block,
                ' and the column name must match the result set exactly or Item will fail at run
                ' time.
                LiberaTareasSecuencias = IIf(dtTabla.Rows(0).IsNull("LiberaTareasSecuencias"), Nothing, dtTabla.Rows(0).Item("LiberaTareasSecuencias"))

            Else
                'Mandar el mensaje de error
                _Err = True
                ' The key values are appended right after the text with no separator. For example,
                ' IDEmbarque 5 and IDDetalleEmbarque 2 produce "...para el
                ' IDEmbarque,IDDetalleEmbarque5,2".
                _ErrorStr = "Falta información en la entidad DetalleEmbarque para el IDEmbarque,IDDetalleEmbarque"
                ' IDEmbarque is joined with &, which treats Nothing as an empty string.
                ' IDDetalleEmbarque uses ToString instead.
                _ErrorStr += IDEmbarque & "," & IDDetalleEmbarque.ToString
            End If
        End If

        'Liberar recurso
        If Not dtsSelecciona Is Nothing Then
            ' Disposing is done only after every value has been copied into the object's members.
            ' That way nothing read above depends on the DataSet staying alive.
            dtsSelecciona.Dispose()
            ' Clearing the reference after Dispose keeps the Is Nothing guard meaningful if this
            ' cleanup is ever repeated.
            dtsSelecciona = Nothing
        End If

        'Liberar recurso
        If Not dtTabla Is Nothing Then
            ' The table is disposed separately from its DataSet. This step is reached only when
            ' the selection succeeded.
            dtTabla.Dispose()
            ' Cleared after Dispose, in the same way as the DataSet.
            dtTabla = Nothing
        End If

    End Sub

#End Region

End Class
