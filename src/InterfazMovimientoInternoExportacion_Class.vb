' Copies one internal movement document and its detail lines into the interface staging tables
' inside one transaction, then runs a follow-up step chosen by the project setting. The public
' MovimientoInternoExportacion logs around _ValidaMovimientoInterno, which opens _TransaccionDB
' and clears staging rows already in state 1 for the document. It then reads the document rows and
' inserts one header plus one detail per row, and passes the transaction to _Procesa, or to
' _Rollback when an earlier step failed. Each helper reports through the inherited _Err and
' _ErrorStr, and the next step runs only while _Err is False.
' IniciaInterfazMovimientoInternoExportacion moves rows in state 4 back to state 1 in both staging
' tables.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
''' <summary>
''' _Err, _ErrorStr, _TransaccionDB, _FechaHora, _RegistraBitacora, _Procesa and _Rollback are not
''' declared here, so they come from InterfazComun_Class.
''' </summary>
Public Class InterfazMovimientoInternoExportacion_Class


    Inherits InterfazComun_Class

    ''' <summary>
    ''' Holds the line-level values of the current data row. _DatosMovimientoInternoExportacion
    ''' fills it and _RegistraMovimientoInternoExportacion reads it, so both must run for the same
    ''' row before the loop moves on.
    ''' </summary>
    Protected Structure SMovimientoInternoExportacion
        Dim IDProducto As String
        Dim IDEstadoCalidad As String
        Dim IDTipoTransaccion As Integer
        Dim Cantidad As Double
        Dim FechaHora As Date
        Dim LoteProveedor As String
        Dim LoteFabricante As String
        Dim FechaCaducidad As Date

        ''' <summary>
        ''' Assigning Nothing to the Date fields gives the default Date value, not a null.
        ''' </summary>
        Public Sub Reinicia()
            Me.IDProducto = Nothing
            Me.IDEstadoCalidad = Nothing
            Me.IDTipoTransaccion = 0
            Me.Cantidad = 0
            Me.FechaHora = Nothing
            Me.LoteProveedor = Nothing
            Me.LoteFabricante = Nothing
            Me.FechaCaducidad = Nothing
        End Sub
    End Structure
    ''' <summary>
    ''' Single shared instance: each loop pass overwrites all eight fields, so it only ever
    ''' describes the row being registered.
    ''' </summary>
    Private MovimientoInternoExportacionAux As SMovimientoInternoExportacion


    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Runs after the state-1 detail rows were deleted, on the same object, so its document ID is
    ''' still set for the count. If any rows still match the CuentaPorDocumento count, the header is
    ''' kept. If the count is 0, the state-1 header is deleted too. Example: a document whose three
    ''' details were just deleted counts 0, so its header goes as well.
    ''' </summary>
    Private Sub _RevisaMovimientoInternoExportacion(ByVal MovimientoInternoExportacion As MovimientoInternoExportacion_Class)
        Dim DoctoMovtoInternoExportacion As New DoctoMovtoInternoExportacion_Class
        Dim dNumReg As Double

        dNumReg = MovimientoInternoExportacion.CuentaPorCondicion(MovimientoInternoExportacion_Class.OpcionCuenta.CuentaPorDocumento)
        If Not MovimientoInternoExportacion.Err Then
            If dNumReg > 0 Then
                _Err = False
                _ErrorStr = Nothing
            Else
                ' Sharing _TransaccionDB.cmd keeps this delete inside the open transaction, so the
                ' caller's _Rollback can undo it.
                DoctoMovtoInternoExportacion.Comando = _TransaccionDB.cmd
                DoctoMovtoInternoExportacion.IDDocumentoMovimientoInterno = MovimientoInternoExportacion.IDDocumentoMovimientoInterno
                DoctoMovtoInternoExportacion.IDEstadoInterfazCondicion = 1
                DoctoMovtoInternoExportacion.Elimina(DoctoMovtoInternoExportacion_Class.TipoEliminacion.CondicionPorDocumentoEstado)
                If Not DoctoMovtoInternoExportacion.Err Then
                    _Err = False
                    _ErrorStr = Nothing
                    ' Both log lines are written only when the header delete succeeds, even though
                    ' the details were removed earlier by _EliminaMovimientoInternoExportacion.
                    _RegistraBitacora(TipoIntercambio.MovimientoInternoExportacion, "...... Productos del documento " & DoctoMovtoInternoExportacion.IDDocumentoMovimientoInterno & " eliminados")
                    _RegistraBitacora(TipoIntercambio.MovimientoInternoExportacion, "...... Documento " & DoctoMovtoInternoExportacion.IDDocumentoMovimientoInterno & " eliminado")

                Else
                    _Err = DoctoMovtoInternoExportacion.Err
                    _ErrorStr = DoctoMovtoInternoExportacion.ErrorStr
                    _RegistraBitacora(TipoIntercambio.MovimientoInternoExportacion, "...... " & _ErrorStr)
                End If
            End If
        Else
            _Err = MovimientoInternoExportacion.Err
            _ErrorStr = MovimientoInternoExportacion.ErrorStr
            _RegistraBitacora(TipoIntercambio.MovimientoInternoExportacion, "...... " & _ErrorStr)
        End If
        DoctoMovtoInternoExportacion = Nothing
    End Sub

    ''' <summary>
    ''' Deletes the document's state-1 detail rows. On success it hands the same object to
    ''' _RevisaMovimientoInternoExportacion to decide whether the header must go too. On failure it
    ''' logs the error without the "...... " prefix used elsewhere.
    ''' </summary>
    Private Sub _EliminaMovimientoInternoExportacion(ByVal _IDDocumentoMovimientoInterno As String)
        Dim MovimientoInternoExportacion As New MovimientoInternoExportacion_Class

        MovimientoInternoExportacion.Comando = _TransaccionDB.cmd
        MovimientoInternoExportacion.IDDocumentoMovimientoInterno = _IDDocumentoMovimientoInterno
        MovimientoInternoExportacion.IDEstadoInterfazCondicion = 1
        MovimientoInternoExportacion.Elimina(MovimientoInternoExportacion_Class.TipoEliminacion.CondicionPorDocumentoEstado)
        If Not MovimientoInternoExportacion.Err Then
            _RevisaMovimientoInternoExportacion(MovimientoInternoExportacion)
        Else
            _Err = MovimientoInternoExportacion.Err
            _ErrorStr = MovimientoInternoExportacion.ErrorStr
            _RegistraBitacora(TipoIntercambio.MovimientoInternoExportacion, _ErrorStr)
        End If
    End Sub

    ''' <summary>
    ''' Builds one detail row by combining document-level fields from DocumentoMovimientoInterno
    ''' with line-level fields from MovimientoInternoExportacionAux. lIDDetalleMovimientoInterno is
    ''' the 1-based position that the loop passes in.
    ''' </summary>
    Private Sub _RegistraMovimientoInternoExportacion(ByVal DocumentoMovimientoInterno As DocumentoMovimientoInterno_Class, ByVal lIDDetalleMovimientoInterno As Long)
        Dim MovimientoInternoExportacion As New MovimientoInternoExportacion_Class

        MovimientoInternoExportacion.Comando = _TransaccionDB.cmd
        MovimientoInternoExportacion.IDDocumentoMovimientoInterno = DocumentoMovimientoInterno.IDDocumentoMovimientoInterno
        MovimientoInternoExportacion.IDDetalleMovimientoInterno = lIDDetalleMovimientoInterno
        MovimientoInternoExportacion.IDBodega = DocumentoMovimientoInterno.IDBodega
        MovimientoInternoExportacion.IDCompania = DocumentoMovimientoInterno.IDCompania
        MovimientoInternoExportacion.IDProducto = MovimientoInternoExportacionAux.IDProducto
        MovimientoInternoExportacion.IDMotivoAjuste = DocumentoMovimientoInterno.IDMotivoAjuste
        MovimientoInternoExportacion.IDClaseMotivoAjuste = DocumentoMovimientoInterno.IDClaseMotivoAjuste
        MovimientoInternoExportacion.IDCentroCosto = DocumentoMovimientoInterno.IDCentroCosto
        MovimientoInternoExportacion.IDFilial = DocumentoMovimientoInterno.IDFilial
        MovimientoInternoExportacion.IDMotivoControlCalidad = DocumentoMovimientoInterno.IDMotivoControlCalidad
        MovimientoInternoExportacion.IDEstadoCalidad = MovimientoInternoExportacionAux.IDEstadoCalidad
        MovimientoInternoExportacion.IDTipoTransaccion = MovimientoInternoExportacionAux.IDTipoTransaccion
        MovimientoInternoExportacion.Cantidad = MovimientoInternoExportacionAux.Cantidad
        ' FechaHoraT keeps the timestamp of the source row, while FechaHora below gets the
        ' interface's own _FechaHora.
        MovimientoInternoExportacion.FechaHoraT = MovimientoInternoExportacionAux.FechaHora
        ' State 1 is the state the cleanup deletes look for, so a rerun of the same document
        ' replaces these rows instead of adding to them.
        MovimientoInternoExportacion.IDEstadoInterfaz = 1
        MovimientoInternoExportacion.FechaHora = _FechaHora

        MovimientoInternoExportacion.LoteProveedor = MovimientoInternoExportacionAux.LoteProveedor
        MovimientoInternoExportacion.LoteFabricante = MovimientoInternoExportacionAux.LoteFabricante
        MovimientoInternoExportacion.FechaCaducidad = MovimientoInternoExportacionAux.FechaCaducidad
        MovimientoInternoExportacion.Agrega()

        If Not MovimientoInternoExportacion.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = MovimientoInternoExportacion.Err
            _ErrorStr = MovimientoInternoExportacion.ErrorStr
            _RegistraBitacora(TipoIntercambio.MovimientoInternoExportacion, "...... " & _ErrorStr)
        End If
        MovimientoInternoExportacion = Nothing
    End Sub

    ''' <summary>
    ''' Deletes only the header rows in state 1 for the document. It is reached when the header
    ''' count is nonzero but no state-1 detail rows were found.
    ''' </summary>
    Private Sub _EliminaDoctoMovtoInternoExportacion(ByVal _IDDocumentoMovimientoInterno As String)
        Dim DoctoMovtoInternoExportacion As New DoctoMovtoInternoExportacion_Class

        DoctoMovtoInternoExportacion.Comando = _TransaccionDB.cmd
        DoctoMovtoInternoExportacion.IDDocumentoMovimientoInterno = _IDDocumentoMovimientoInterno
        DoctoMovtoInternoExportacion.IDEstadoInterfazCondicion = 1
        DoctoMovtoInternoExportacion.Elimina(DoctoMovtoInternoExportacion_Class.TipoEliminacion.CondicionPorDocumentoEstado)
        If Not DoctoMovtoInternoExportacion.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = DoctoMovtoInternoExportacion.Err
            _ErrorStr = DoctoMovtoInternoExportacion.ErrorStr
            _RegistraBitacora(TipoIntercambio.MovimientoInternoExportacion, "...... " & _ErrorStr)
        End If
        DoctoMovtoInternoExportacion = Nothing
    End Sub

    ''' <summary>
    ''' Inserts the staging header from the document fields, also in state 1 and stamped with
    ''' _FechaHora.
    ''' </summary>
    Private Sub _RegistraDoctoMovtoInternoExportacion(ByVal DocumentoMovimientoInterno As DocumentoMovimientoInterno_Class)
        Dim DoctoMovtoInternoExportacion As New DoctoMovtoInternoExportacion_Class

        DoctoMovtoInternoExportacion.Comando = _TransaccionDB.cmd
        DoctoMovtoInternoExportacion.IDDocumentoMovimientoInterno = DocumentoMovimientoInterno.IDDocumentoMovimientoInterno
        DoctoMovtoInternoExportacion.IDBodega = DocumentoMovimientoInterno.IDBodega
        DoctoMovtoInternoExportacion.IDCompania = DocumentoMovimientoInterno.IDCompania
        DoctoMovtoInternoExportacion.DocumentoReferencia = DocumentoMovimientoInterno.DocumentoReferencia
        DoctoMovtoInternoExportacion.FechaDocumento = DocumentoMovimientoInterno.FechaDocumento
        DoctoMovtoInternoExportacion.Observacion = DocumentoMovimientoInterno.Observacion
        DoctoMovtoInternoExportacion.Nota1 = DocumentoMovimientoInterno.Nota1
        DoctoMovtoInternoExportacion.Nota2 = DocumentoMovimientoInterno.Nota2
        DoctoMovtoInternoExportacion.IDEstadoInterfaz = 1
        DoctoMovtoInternoExportacion.FechaHora = _FechaHora
        DoctoMovtoInternoExportacion.Agrega()

        If Not DoctoMovtoInternoExportacion.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = DoctoMovtoInternoExportacion.Err
            _ErrorStr = DoctoMovtoInternoExportacion.ErrorStr
            _RegistraBitacora(TipoIntercambio.MovimientoInternoExportacion, "...... " & _ErrorStr)
        End If
        DoctoMovtoInternoExportacion = Nothing
    End Sub

    ''' <summary>
    ''' The header is inserted only for detail number 1, so a document gets one header, written
    ''' before its first detail. Example: three rows call this with 1, 2 and 3, and only the first
    ''' call inserts a header. Later calls reset _Err to False so their detail is still written.
    ''' </summary>
    Private Sub _ControlaMovimientoInternoExportacion(ByVal DocumentoMovimientoInterno As DocumentoMovimientoInterno_Class, ByVal _IDDetalleMovimientoInterno As Integer)

        If _IDDetalleMovimientoInterno = 1 Then
            _RegistraDoctoMovtoInternoExportacion(DocumentoMovimientoInterno)
        Else
            _Err = False
        End If

        ' If the header insert failed, its detail is skipped and the loop in the caller stops on
        ' the _Err it left set.
        If Not _Err Then
            _RegistraMovimientoInternoExportacion(DocumentoMovimientoInterno, _IDDetalleMovimientoInterno)
        End If
    End Sub

    ''' <summary>
    ''' Reads the document and its details in one result set: every row repeats the header columns
    ''' next to one detail line.
    ''' </summary>
    Private Sub _DatosMovimientoInternoExportacion(ByVal _IDDocumentoMovimientoInterno As String)
        Dim DocumentoMovimientoInterno As New DocumentoMovimientoInterno_Class
        Dim DatosMovimientoInterno As DataSet
        Dim DatosMovimientoInternoTbl As DataTable
        Dim indice As Integer
        Dim Renglon As DataRow

        ' indice serves as the table number (0) and then as the row position inside the loop; the
        ' loop reads rows by indice rather than through Renglon.
        indice = 0

        DocumentoMovimientoInterno.IDDocumentoMovimientoInterno = _IDDocumentoMovimientoInterno
        DatosMovimientoInterno = DocumentoMovimientoInterno.Selecciona(DocumentoMovimientoInterno_Class.OpcionConsulta.SeleccionaDoctoDetMovtoInterno)
        If Not DocumentoMovimientoInterno.Err Then

            'Se crean las estructuras de datos para recorrerlas
            DatosMovimientoInternoTbl = DatosMovimientoInterno.Tables(indice)
            ' A result with no rows sets _Err, so _ValidaMovimientoInterno rolls back the cleanup
            ' it already did.
            If DatosMovimientoInternoTbl.Rows.Count > 0 Then

                For Each Renglon In DatosMovimientoInternoTbl.Rows

                    ' Header properties are reassigned from every row, so each detail insert reads
                    ' the header values of its own row.
                    DocumentoMovimientoInterno.IDDocumentoMovimientoInterno = DatosMovimientoInternoTbl.Rows(indice)("IDDocumentoMovimientoInterno")
                    DocumentoMovimientoInterno.IDBodega = DatosMovimientoInternoTbl.Rows(indice)("IDBodega")
                    DocumentoMovimientoInterno.IDCompania = DatosMovimientoInternoTbl.Rows(indice)("IDCompania")
                    ' IIf evaluates both branches, which works here because reading a null column
                    ' returns DBNull without throwing. The IsNull test then picks Nothing instead
                    ' of DBNull.
                    DocumentoMovimientoInterno.DocumentoReferencia = IIf(DatosMovimientoInternoTbl.Rows(indice).IsNull("DocumentoReferencia"), Nothing, DatosMovimientoInternoTbl.Rows(indice)("DocumentoReferencia"))
                    DocumentoMovimientoInterno.IDMotivoAjuste = IIf(DatosMovimientoInternoTbl.Rows(indice).IsNull("IDMotivoAjuste"), Nothing, DatosMovimientoInternoTbl.Rows(indice)("IDMotivoAjuste"))
                    DocumentoMovimientoInterno.IDClaseMotivoAjuste = IIf(DatosMovimientoInternoTbl.Rows(indice).IsNull("IDClaseMotivoAjuste"), Nothing, DatosMovimientoInternoTbl.Rows(indice)("IDClaseMotivoAjuste"))
                    DocumentoMovimientoInterno.IDCentroCosto = IIf(DatosMovimientoInternoTbl.Rows(indice).IsNull("IDCentroCosto"), Nothing, DatosMovimientoInternoTbl.Rows(indice)("IDCentroCosto"))
                    DocumentoMovimientoInterno.IDFilial = IIf(DatosMovimientoInternoTbl.Rows(indice).IsNull("IDFilial"), Nothing, DatosMovimientoInternoTbl.Rows(indice)("IDFilial"))
                    DocumentoMovimientoInterno.IDMotivoControlCalidad = IIf(DatosMovimientoInternoTbl.Rows(indice).IsNull("IDMotivoControlCalidad"), Nothing, DatosMovimientoInternoTbl.Rows(indice)("IDMotivoControlCalidad"))
                    DocumentoMovimientoInterno.FechaDocumento = IIf(DatosMovimientoInternoTbl.Rows(indice).IsNull("FechaDocumento"), Nothing, DatosMovimientoInternoTbl.Rows(indice)("FechaDocumento"))
                    DocumentoMovimientoInterno.Observacion = IIf(DatosMovimientoInternoTbl.Rows(indice).IsNull("Observacion"), Nothing, DatosMovimientoInternoTbl.Rows(indice)("Observacion"))
                    DocumentoMovimientoInterno.Nota1 = IIf(DatosMovimientoInternoTbl.Rows(indice).IsNull("Nota1"), Nothing, DatosMovimientoInternoTbl.Rows(indice)("Nota1"))
                    DocumentoMovimientoInterno.Nota2 = IIf(DatosMovimientoInternoTbl.Rows(indice).IsNull("Nota2"), Nothing, DatosMovimientoInternoTbl.Rows(indice)("Nota2"))

                    ' These columns are assigned without a null check, unlike the optional lot and
                    ' expiry columns below.
                    MovimientoInternoExportacionAux.IDProducto = DatosMovimientoInternoTbl.Rows(indice)("IDProducto")
                    MovimientoInternoExportacionAux.IDEstadoCalidad = DatosMovimientoInternoTbl.Rows(indice)("IDEstadoCalidad")
                    MovimientoInternoExportacionAux.IDTipoTransaccion = DatosMovimientoInternoTbl.Rows(indice)("IDTipoTransaccion")
                    MovimientoInternoExportacionAux.Cantidad = DatosMovimientoInternoTbl.Rows(indice)("Cantidad")
                    MovimientoInternoExportacionAux.FechaHora = DatosMovimientoInternoTbl.Rows(indice)("FechaHora")
                    MovimientoInternoExportacionAux.LoteProveedor = IIf(DatosMovimientoInternoTbl.Rows(indice).IsNull("LoteProveedor"), Nothing, DatosMovimientoInternoTbl.Rows(indice)("LoteProveedor"))
                    MovimientoInternoExportacionAux.LoteFabricante = IIf(DatosMovimientoInternoTbl.Rows(indice).IsNull("LoteFabricante"), Nothing, DatosMovimientoInternoTbl.Rows(indice)("LoteFabricante"))
                    MovimientoInternoExportacionAux.FechaCaducidad = IIf(DatosMovimientoInternoTbl.Rows(indice).IsNull("FechaCaducidad"), Nothing, DatosMovimientoInternoTbl.Rows(indice)("FechaCaducidad"))

                    ' indice + 1 makes detail numbers 1-based, and the value 1 is what triggers
                    ' the header insert.
                    _ControlaMovimientoInternoExportacion(DocumentoMovimientoInterno, indice + 1)
                    ' Leaves at the first failure without advancing indice, so the caller sees the
                    ' error of that row.
                    If _Err Then
                        Exit For
                    End If
                    indice = indice + 1
                Next

            Else
                _Err = True
                _ErrorStr = "No hay detalles de ingreso para importar en la entidad DetalleIngresoExportacion"
                _RegistraBitacora(TipoIntercambio.MovimientoInternoExportacion, "...... " & _ErrorStr)
            End If
        Else
            _Err = DocumentoMovimientoInterno.Err
            _ErrorStr = DocumentoMovimientoInterno.ErrorStr
            _RegistraBitacora(TipoIntercambio.MovimientoInternoExportacion, "...... " & _ErrorStr)
        End If
        DocumentoMovimientoInterno = Nothing

        ' Each object is released only if it was assigned, since the select may have failed before
        ' returning data.
        If Not DatosMovimientoInterno Is Nothing Then
            DatosMovimientoInterno.Dispose()
            DatosMovimientoInterno = Nothing
        End If

        If Not DatosMovimientoInternoTbl Is Nothing Then
            DatosMovimientoInternoTbl.Dispose()
            DatosMovimientoInternoTbl = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Called when no state-1 details exist. A zero count leaves nothing to clear and sets _Err to
    ''' False. A nonzero count deletes the state-1 header through
    ''' _EliminaDoctoMovtoInternoExportacion.
    ''' </summary>
    Private Sub _ExisteDoctoMovtoInternoExportacion(ByVal _IDDocumentoMovimientoInterno As String)
        Dim DoctoMovtoInternoExportacion As New DoctoMovtoInternoExportacion_Class
        Dim dNumReg As Double

        DoctoMovtoInternoExportacion.Comando = _TransaccionDB.cmd
        DoctoMovtoInternoExportacion.IDDocumentoMovimientoInterno = _IDDocumentoMovimientoInterno
        dNumReg = DoctoMovtoInternoExportacion.CuentaPorCondicion(DoctoMovtoInternoExportacion_Class.OpcionCuenta.CuentaPorDocumentoEstado)
        If Not DoctoMovtoInternoExportacion.Err Then
            If dNumReg = 0 Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _EliminaDoctoMovtoInternoExportacion(_IDDocumentoMovimientoInterno)
            End If
        Else
            _Err = DoctoMovtoInternoExportacion.Err
            _ErrorStr = DoctoMovtoInternoExportacion.ErrorStr
            _RegistraBitacora(TipoIntercambio.MovimientoInternoExportacion, _ErrorStr)
        End If
        DoctoMovtoInternoExportacion = Nothing
    End Sub

    Private Sub _ExisteDocumentoMovimientoInterno(ByVal _IDDocumentoMovimientoInterno As String)
        ' This local has the same name as the structure field and hides it within this method; it
        ' is a staging class instance, not the structure.
        Dim MovimientoInternoExportacionAux As New MovimientoInternoExportacion_Class
        Dim dNumReg As Double

        MovimientoInternoExportacionAux.IDDocumentoMovimientoInterno = _IDDocumentoMovimientoInterno
        MovimientoInternoExportacionAux.IDEstadoInterfaz = 1
        ' A nonzero count of state-1 details sends cleanup through the detail delete, which may
        ' also remove the header. A zero count checks the header alone. Every path leaves _Err set
        ' for _ValidaMovimientoInterno.
        dNumReg = MovimientoInternoExportacionAux.CuentaPorCondicion(MovimientoInternoExportacion_Class.OpcionCuenta.CuentaPorDocumentoEstado)
        If Not MovimientoInternoExportacionAux.Err Then
            If dNumReg > 0 Then
                _EliminaMovimientoInternoExportacion(_IDDocumentoMovimientoInterno)
            Else
                _ExisteDoctoMovtoInternoExportacion(_IDDocumentoMovimientoInterno)
            End If
        Else
            _Err = MovimientoInternoExportacionAux.Err
            _ErrorStr = MovimientoInternoExportacionAux.ErrorStr
            _RegistraBitacora(TipoIntercambio.MovimientoInternoExportacion, _ErrorStr)
        End If
        MovimientoInternoExportacionAux = Nothing
    End Sub

    ''' <summary>
    ''' Runs the procedure through the object returned by TipoDB("strConnSQL") using late binding
    ''' (Option Strict Off). It does not go through _TransaccionDB. The function returns True only
    ''' when the procedure's return value is 1, and it logs success or failure either way.
    ''' </summary>
    Private Function _SPMovimientoInternoExportacion(ByVal _DocumentoReferencia As Long, ByVal _BDHost As String) As Boolean
        Dim lparams As New Microsoft.VisualBasic.Collection
        ' @DocumentoReferencia is sent as SQL int, taking the Long that the caller converted.
        Dim par1 As New SqlParameter("@DocumentoReferencia", SqlDbType.Int, 1)
        Dim par_retval As New SqlParameter("RETURN_VALUE", SqlDbType.Int)
        Dim nombresp As String
        Dim strConnSQL As Object

        _SPMovimientoInternoExportacion = False
        strConnSQL = TipoDB("strConnSQL")

        par1.Value = _DocumentoReferencia

        ' Marking the parameter as ReturnValue is what lets the procedure's RETURN status be read
        ' back after EjecutaSP.
        par_retval.Direction = ParameterDirection.ReturnValue

        lparams.Add(par1)
        lparams.Add(par_retval)

        ' The configured database name forms a three-part name, so the procedure runs in that
        ' database; for a value X the name is X.dbo.t_Interfaz_4U_MovimientosInternos.
        nombresp = _BDHost & ".dbo.t_Interfaz_4U_MovimientosInternos"

        strConnSQL.EjecutaSP(nombresp, lparams)

        If par_retval.Value = 1 Then
            _SPMovimientoInternoExportacion = True
            _RegistraBitacora(TipoIntercambio.MovimientoInternoExportacion, "...... Exito al ejecutar el sp: " & nombresp & " del documento " & _DocumentoReferencia)
        Else
            _RegistraBitacora(TipoIntercambio.MovimientoInternoExportacion, "...... Error al ejecutar el sp: " & nombresp & " del documento " & _DocumentoReferencia)
        End If

    End Function

    ' ''' <summary>
    ' ''' Recupera el valor del documento de referencia
    ' ''' </summary>
    Private Sub _ValorDocumentoReferencia(ByVal _IDDocumentoMovimientoInterno As String, ByRef _DocumentoReferencia As String)
        ' _DocumentoReferencia is written only when the load succeeds. On error the caller's
        ' variable stays as it was and _Err is set, which the caller checks before using it.
        Dim DocumentoMovimientoInterno As New DocumentoMovimientoInterno_Class

        DocumentoMovimientoInterno.IDDocumentoMovimientoInterno = _IDDocumentoMovimientoInterno
        DocumentoMovimientoInterno.SeleccionaProceso()

        If Not DocumentoMovimientoInterno.Err Then
            _DocumentoReferencia = DocumentoMovimientoInterno.DocumentoReferencia
        Else
            _Err = DocumentoMovimientoInterno.Err
            _ErrorStr = DocumentoMovimientoInterno.ErrorStr
            _RegistraBitacora(TipoIntercambio.MovimientoInternoExportacion, "...... " & _ErrorStr)
        End If

        DocumentoMovimientoInterno = Nothing

    End Sub

    ''' <summary>
    ''' Follow-up chosen by the first value of the strProyecto setting: "4UL" does nothing,
    ''' "LANLATIX" runs the stored procedure, "OBVETOR" launches an external program. Any other
    ''' value also does nothing. Errors here set _Err after the inserts were already handed to
    ''' _Procesa.
    ''' </summary>
    Private Sub _ExcepcionesMovimientoInternoExportacion(ByVal _IDDocumentoMovimientoInterno As String)
        Dim _DocumentoReferencia As String
        Dim _BDHost As String
        Dim lDoctoReferencia As Long
        Dim nombresp As String
        Dim ex2 As Exception
        Dim APPDir As String
        Dim ID_APP As Integer

        Select Case CStr(System.Configuration.ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0))

            Case "4UL"

            Case "LANLATIX"
                _ValorDocumentoReferencia(_IDDocumentoMovimientoInterno, _DocumentoReferencia)
                If Not _Err Then
                    ' In Visual Basic, comparing a String with Nothing treats Nothing as an empty
                    ' string, so both a missing and an empty reference take the Else branch and
                    ' are only logged.
                    If _DocumentoReferencia <> Nothing Then
                        Try
                            ' CLng throws for text that is not numeric, for example "12A", and the
                            ' Catch below reports it. A value such as "00125" becomes 125.
                            lDoctoReferencia = CLng(_DocumentoReferencia)
                            _BDHost = _ValorConfiguracionInterfaz("BDHost", TipoIntercambio.MovimientoInternoExportacion)
                            ' A return value other than 1 is logged and sets _Err.
                            If Not _SPMovimientoInternoExportacion(lDoctoReferencia, _BDHost) Then
                                ' The log entry was already written inside
                                ' _SPMovimientoInternoExportacion, so only the error fields are
                                ' set here.
                                _Err = True
                                _ErrorStr = "...... Error al ejecutar el sp: " & _BDHost & ".dbo.t_Interfaz_4U_MovimientosInternos del documento " & lDoctoReferencia
                            End If
                        Catch ex2
                            nombresp = _BDHost & ".dbo.t_Interfaz_4U_MovimientosInternos"
                            _Err = True
                            _ErrorStr = "...... El documento del movimiento interno no es numerico. No se puede ejecutar el SP " & nombresp & ex2.Message
                            _RegistraBitacora(TipoIntercambio.MovimientoInternoExportacion, _ErrorStr)
                        End Try
                    Else
                        _RegistraBitacora(TipoIntercambio.MovimientoInternoExportacion, "El documento referencia es nulo")
                    End If
                End If
            Case "OBVETOR"
                ' ID_APP is placed before the document ID without a separator. Example: ID "105"
                ' gives the argument "2105".
                APPDir = "C:\Winapp\InterfazOBVETOR\bin\InterfazErgonMelrario.exe"
                ID_APP = 2
                Try
                    ' The combined value goes through _ArgumentoLineaComando so the program
                    ' receives it as exactly one argument, even with spaces or quotes.
                    Dim Inicio As New System.Diagnostics.ProcessStartInfo(APPDir, _ArgumentoLineaComando(CStr(ID_APP) & _IDDocumentoMovimientoInterno))
                    Inicio.UseShellExecute = False
                    Inicio.WindowStyle = System.Diagnostics.ProcessWindowStyle.Normal
                    ' WaitForExit blocks this export until the launched program ends. The Using
                    ' block then releases the process handle.
                    Using Proceso As System.Diagnostics.Process = System.Diagnostics.Process.Start(Inicio)
                        Proceso.WaitForExit()
                    End Using

                Catch ex As Exception
                    _Err = True
                    _ErrorStr = ex.Message
                    _RegistraBitacora(TipoIntercambio.MovimientoInternoExportacion, _ErrorStr)
                End Try

        End Select

    End Sub

    ''' <summary>
    ''' Quotes one value as a single Windows command-line argument. Backslashes count as literal
    ''' except when they come before a quote, where they must be doubled. Example: say "hi" becomes
    ''' "say \"hi\"", and C:\x y\ becomes "C:\x y\\". An empty value becomes a pair of quotes so the
    ''' argument is not lost.
    ''' </summary>
    Private Function _ArgumentoLineaComando(ByVal Valor As String) As String
        ' Values that are not empty and have no space, tab, quote or line break are returned
        ' unchanged; "2105" needs no quoting.
        If Valor.Length > 0 AndAlso Valor.IndexOfAny(New Char() {" "c, ControlChars.Tab, ControlChars.Quote, ControlChars.Lf, ControlChars.Cr}) < 0 Then
            Return Valor
        End If
        Dim Resultado As New System.Text.StringBuilder("""")
        Dim Diagonales As Integer = 0
        For Each Caracter As Char In Valor
            ' Backslashes are only counted at first, because how many to emit depends on what
            ' follows them.
            If Caracter = "\"c Then
                Diagonales += 1
            ElseIf Caracter = """"c Then
                ' Before a literal quote, n pending backslashes become 2n + 1: the doubled ones
                ' stay literal and the extra one escapes the quote. Two backslashes then a quote
                ' give five backslashes and a quote.
                Resultado.Append("\"c, Diagonales * 2 + 1)
                Resultado.Append(""""c)
                Diagonales = 0
            Else
                ' Backslashes not followed by a quote keep their count, since the parser reads
                ' them literally.
                Resultado.Append("\"c, Diagonales)
                Resultado.Append(Caracter)
                Diagonales = 0
            End If
        Next
        ' Trailing backslashes are doubled because the closing quote follows them, and a single
        ' one would escape it.
        Resultado.Append("\"c, Diagonales * 2)
        Resultado.Append(""""c)
        Return Resultado.ToString()
    End Function

    Private Sub _ValidaMovimientoInterno(ByVal _IDDocumentoMovimientoInterno As String)

        ' Runs the whole export of one document and leaves the outcome in _Err and _ErrorStr.
        _RegistraBitacora(TipoIntercambio.MovimientoInternoExportacion, "---> Documento Movimiento Interno: " & _IDDocumentoMovimientoInterno)

        ' Every helper below builds its commands on this transaction through _TransaccionDB.cmd,
        ' so it must be set before any of them runs.
        _TransaccionDB = TipoTransaccionDB("strConnInterfaz")

        ' Cleanup comes first so that state-1 rows left by an earlier run of the same document are
        ' removed before the new ones are inserted.
        _ExisteDocumentoMovimientoInterno(_IDDocumentoMovimientoInterno)
        If Not _Err Then
            _DatosMovimientoInternoExportacion(_IDDocumentoMovimientoInterno)
        End If

        ' The project-specific step runs only after _Procesa succeeds. An error it raises is
        ' logged and kept in _Err, but it is not followed by _Rollback here.
        If Not _Err Then
            _Procesa(_TransaccionDB)
            If Not _Err Then
                _RegistraBitacora(TipoIntercambio.MovimientoInternoExportacion, "---> Exportado")
                _ExcepcionesMovimientoInternoExportacion(_IDDocumentoMovimientoInterno)
            End If
        Else
            ' Rolls back when cleanup or loading failed, which undoes the deletes and any inserts
            ' that were already made.
            _Rollback(_TransaccionDB)
        End If
        ' Cleared so the next document opens its own transaction.
        _TransaccionDB = Nothing
    End Sub

    ''' <summary>
    ''' Moves rows from state 4 back to state 1, header rows first. Detail rows are updated only
    ''' when the header update succeeded. Errors are returned in _Err and _ErrorStr without a log
    ''' entry.
    ''' </summary>
    Public Sub IniciaInterfazMovimientoInternoExportacion()
        Dim DoctoMovtoInternoExportacion As New DoctoMovtoInternoExportacion_Class
        Dim MovimientoInternoExportacion As New MovimientoInternoExportacion_Class

        DoctoMovtoInternoExportacion.IDEstadoInterfaz = 1
        DoctoMovtoInternoExportacion.IDEstadoInterfazCondicion = 4
        DoctoMovtoInternoExportacion.Modifica(DoctoMovtoInternoExportacion_Class.TipoModificacion.CondicionEstadoInterfaz)
        If Not DoctoMovtoInternoExportacion.Err Then
            MovimientoInternoExportacion.IDEstadoInterfaz = 1
            MovimientoInternoExportacion.IDEstadoInterfazCondicion = 4
            MovimientoInternoExportacion.Modifica(MovimientoInternoExportacion_Class.TipoModificacion.CondicionEstadoInterfaz)
            If Not MovimientoInternoExportacion.Err Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = MovimientoInternoExportacion.Err
                _ErrorStr = MovimientoInternoExportacion.ErrorStr
            End If
        Else
            _Err = DoctoMovtoInternoExportacion.Err
            _ErrorStr = DoctoMovtoInternoExportacion.ErrorStr
        End If
        MovimientoInternoExportacion = Nothing
        DoctoMovtoInternoExportacion = Nothing
    End Sub

    ''' <summary>
    ''' Public entry for one document. It only adds the start and end log lines around
    ''' _ValidaMovimientoInterno, so callers read the result from _Err and _ErrorStr.
    ''' </summary>
    Public Sub MovimientoInternoExportacion(ByVal _IDDocumentoMovimientoInterno As String)

        _RegistraBitacora(TipoIntercambio.MovimientoInternoExportacion, "//Inicia la Interfaz//")

        _ValidaMovimientoInterno(_IDDocumentoMovimientoInterno)

        _RegistraBitacora(TipoIntercambio.MovimientoInternoExportacion, "//Termina la Interfaz//")
    End Sub


End Class
