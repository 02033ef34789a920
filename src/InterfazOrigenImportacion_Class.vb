' Imports origin records from the OrigenImportacion staging entity into the Origen catalog, then
' records each row's outcome back in the staging entity. CatalogoOrigen drives a run. It sends old
' staging rows to quarantine, returns rows left in error to Migrado so they are retried, then
' selects Migrado rows up to a configured maximum. Each row is trimmed and truncated, checked
' against the type, priority and zone lookups, then added, deleted or modified in Origen by its A,
' B or C afectacion code, and finally marked imported, error or quarantine. Every step reports
' through the shared _Err and _ErrorStr fields, so each call reads the flag the previous one left,
' and the order of calls decides the state written for each row.
Option Explicit On
Option Strict On
Imports System.Configuration
Imports System.Data

Public Class InterfazOrigenImportacion_Class
    Inherits InterfazComun_Class

    ''' <summary>
    ''' Staging type codes; only Proveedor is referenced here, as the default type for an added
    ''' record when the row gives none and none is configured.
    ''' </summary>
    Private Enum TipoOrigen
        Proveedor = 1
        Produccion = 2
        Bodega = 3
        Cliente = 4
    End Enum

    ''' <summary>
    ''' Writes one staging row's result back to OrigenImportacion, taking the new state from the
    ''' _Err flag left by validation and registration. A failed deletion (code B) goes to Cuarentena
    ''' rather than ErrorImportacionExportacion, so _ReprocesoOrigenImportacion, which works on
    ''' error rows, does not retry it. Success becomes ImportadoExportado and any other failure
    ''' ErrorImportacionExportacion.
    ''' </summary>
    Private Sub _MarcaOrigenImportacion(ByVal _IDOrigen As String, ByVal _IDTipoAfectacion As String, ByVal _FechaHoraCondicion As Date)
        Dim _OrigenImportacion As New OrigenImportacion_Class

        _OrigenImportacion.IDOrigen = _IDOrigen
        ' IDEstadoInterfazCondicion and the two bounds form the condition for the
        ' CondicionOrigenEdoIntFecha update; both bounds start from the row's own FechaHora and
        ' differ only in the last AgregaHoraAFecha argument, 0 versus 1.
        _OrigenImportacion.IDEstadoInterfazCondicion = EstadoInterfaz.Migrado
        ' The row is stamped with the run's _FechaHora, while its original timestamp is used only
        ' to build the bounds.
        _OrigenImportacion.FechaHora = _FechaHora
        _OrigenImportacion.FechaHoraInicial = AgregaHoraAFecha(_FechaHoraCondicion, 0, 0, 0)
        _OrigenImportacion.FechaHoraFinal = AgregaHoraAFecha(_FechaHoraCondicion, 0, 0, 1)
        ' Example: afectacion "b" with _Err True gives Cuarentena, "A" with _Err True gives
        ' ErrorImportacionExportacion, and any code with _Err False gives ImportadoExportado.
        If (UCase(_IDTipoAfectacion) = "B") And _Err Then
            _OrigenImportacion.IDEstadoInterfaz = EstadoInterfaz.Cuarentena
        Else
            If Not _Err Then
                _OrigenImportacion.IDEstadoInterfaz = EstadoInterfaz.ImportadoExportado
            Else
                _OrigenImportacion.IDEstadoInterfaz = EstadoInterfaz.ErrorImportacionExportacion
            End If
        End If
        _OrigenImportacion.Modifica(OrigenImportacion_Class.TipoModificacion.CondicionOrigenEdoIntFecha)
        ' The result message is logged only when the state update itself succeeded; a failed
        ' update overwrites _Err and _ErrorStr with its own error, which then reaches the caller.
        If Not _OrigenImportacion.Err Then
            Select Case _OrigenImportacion.IDEstadoInterfaz
                Case EstadoInterfaz.ImportadoExportado
                    _RegistraBitacora(TipoIntercambio.CatalogoOrigenImportacion, "---> Importado")
                Case EstadoInterfaz.ErrorImportacionExportacion
                    _RegistraBitacora(TipoIntercambio.CatalogoOrigenImportacion, "---> Error Importacion")
                Case EstadoInterfaz.Cuarentena
                    _RegistraBitacora(TipoIntercambio.CatalogoOrigenImportacion, "---> Cuarentena")
            End Select
        Else
            _Err = _OrigenImportacion.Err
            _ErrorStr = _OrigenImportacion.ErrorStr
            _RegistraBitacora(TipoIntercambio.CatalogoOrigenImportacion, "...... " + _ErrorStr)
        End If
        _OrigenImportacion = Nothing
    End Sub

    ''' <summary>
    ''' Fills the fields a change row did not supply from the record already stored, so a
    ''' modification overwrites only what the row carries. The stored record is loaded by the
    ''' staging IDOrigen; -1 in type, priority or zone (set from a NULL column when the row is read)
    ''' and an empty or Nothing email mean "keep the stored value". If the load fails, _Err is set
    ''' and _ModificaOrigen skips the update.
    ''' </summary>
    Private Sub _ValidaModificaOrigen(ByVal Origen As Origen_Class, ByVal OrigenImportacion As OrigenImportacion_Class)
        Dim _Origen As New Origen_Class
        _Origen.IDOrigen = OrigenImportacion.IDOrigen
        _Origen.SeleccionaProceso()
        If Not _Origen.Err Then
            ' Clears any earlier flag so that _ModificaOrigen sees success after a good load.
            _Err = False
            _ErrorStr = Nothing
            If OrigenImportacion.IDTipoOrigen = -1 Then
                Origen.IDTipoOrigen = _Origen.IDTipoOrigen
            End If
            If OrigenImportacion.IDPrioridad = -1 Then
                Origen.IDPrioridad = _Origen.IDPrioridad
            End If
            If OrigenImportacion.IDZona = -1 Then
                Origen.IDZona = _Origen.IDZona
            End If
            ' In Visual Basic a String compared with = Nothing is also true for "", so an empty
            ' email keeps the stored one too.
            If OrigenImportacion.CorreoElectronico = Nothing Then
                Origen.CorreoElectronico = _Origen.CorreoElectronico
            End If
        Else
            _Err = _Origen.Err
            _ErrorStr = _Origen.ErrorStr
            _RegistraBitacora(TipoIntercambio.CatalogoOrigenImportacion, "...... " + _ErrorStr)
        End If
    End Sub

    ''' <summary>
    ''' Supplies defaults for a new record whose staging row left type, priority or zone at -1. The
    ''' IDTipoOrigen, IDPrioridadOrigen and IDZonaOrigen settings are used when non-zero and found
    ''' by their lookup. A missing setting leaves 0, which falls back to TipoOrigen.Proveedor for
    ''' type and Prioridad.Regular for priority; zone has no fallback and stays -1. A configured
    ''' value that fails its lookup also leaves the field at -1.
    ''' </summary>
    Private Sub _ValidaAgregaOrigen(ByVal Origen As Origen_Class, ByVal OrigenImportacion As OrigenImportacion_Class)
        Dim _ValorConfiguracion As String
        Dim _IDTipoOrigen As Integer = 0
        Dim _IDPrioridad As Integer = 0
        Dim _IDZona As Integer = 0

        Try
            _ValorConfiguracion = _ValorConfiguracionInterfaz("IDTipoOrigen", TipoIntercambio.CatalogoOrigenImportacion)
            ' A setting that is Nothing or empty keeps 0; a non-numeric one makes CInt throw, and
            ' the Catch handles it.
            If _ValorConfiguracion <> Nothing Then _IDTipoOrigen = CInt(_ValorConfiguracion)
            _ValorConfiguracion = _ValorConfiguracionInterfaz("IDPrioridadOrigen", TipoIntercambio.CatalogoOrigenImportacion)
            If _ValorConfiguracion <> Nothing Then _IDPrioridad = CInt(_ValorConfiguracion)
            _ValorConfiguracion = _ValorConfiguracionInterfaz("IDZonaOrigen", TipoIntercambio.CatalogoOrigenImportacion)
            If _ValorConfiguracion <> Nothing Then _IDZona = CInt(_ValorConfiguracion)
            ' Reached only when all three reads returned without throwing; it clears _Err for the
            ' default steps in Finally.
            _Err = False
            _ErrorStr = Nothing
        Catch excepcion As Exception
            _Err = True
            _ErrorStr = excepcion.Message
            _RegistraBitacora(TipoIntercambio.CatalogoOrigenImportacion, "...... " + _ErrorStr)
        Finally
            ' Finally also runs after the Catch, but then _Err is True, so no default is applied
            ' and _AgregaOrigen does not add the record.
            If Not _Err Then
                If OrigenImportacion.IDTipoOrigen = -1 Then
                    If _IDTipoOrigen <> 0 Then
                        If _ExisteTipoOrigen(_IDTipoOrigen, TipoIntercambio.CatalogoOrigenImportacion) Then
                            Origen.IDTipoOrigen = _IDTipoOrigen
                        End If
                    Else
                        Origen.IDTipoOrigen = TipoOrigen.Proveedor
                    End If
                End If
                ' _Err is checked again before each field, so if a lookup sets it the remaining
                ' fields are left untouched.
                If Not _Err Then
                    If OrigenImportacion.IDPrioridad = -1 Then
                        If _IDPrioridad <> 0 Then
                            If _ExistePrioridad(_IDPrioridad, TipoIntercambio.CatalogoOrigenImportacion) Then
                                Origen.IDPrioridad = _IDPrioridad
                            End If
                        Else
                            Origen.IDPrioridad = Prioridad.Regular
                        End If
                    End If
                End If
                If Not _Err Then
                    If OrigenImportacion.IDZona = -1 Then
                        If _IDZona <> 0 Then
                            If _ExisteZona(_IDZona, TipoIntercambio.CatalogoOrigenImportacion) Then
                                Origen.IDZona = _IDZona
                            End If
                        End If
                    End If
                End If
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Validation must run first because Origen still holds the -1 and empty placeholders copied
    ''' from the staging row; Modifica runs only when the stored record was loaded. The outcome
    ''' stays in _Err for _MarcaOrigenImportacion.
    ''' </summary>
    Private Sub _ModificaOrigen(ByVal Origen As Origen_Class, ByVal OrigenImportacion As OrigenImportacion_Class)

        _ValidaModificaOrigen(Origen, OrigenImportacion)
        If Not _Err Then
            Origen.Modifica()
            If Not Origen.Err Then
                _Err = False
                _ErrorStr = Nothing
                _RegistraBitacora(TipoIntercambio.CatalogoOrigenImportacion, "...... Modificado")
            Else
                _Err = Origen.Err
                _ErrorStr = Origen.ErrorStr
                _RegistraBitacora(TipoIntercambio.CatalogoOrigenImportacion, "...... " + _ErrorStr)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Deletes with no prior validation; a failure leaves _Err True, which _MarcaOrigenImportacion
    ''' turns into Cuarentena for a B row.
    ''' </summary>
    Private Sub _EliminaOrigen(ByVal Origen As Origen_Class)
        Origen.Elimina()
        If Not Origen.Err Then
            _Err = False
            _ErrorStr = Nothing
            _RegistraBitacora(TipoIntercambio.CatalogoOrigenImportacion, "...... Eliminado")
        Else
            _Err = Origen.Err
            _ErrorStr = Origen.ErrorStr
            _RegistraBitacora(TipoIntercambio.CatalogoOrigenImportacion, "...... " + _ErrorStr)
        End If
    End Sub

    ''' <summary>
    ''' Follows the same pattern as _ModificaOrigen but takes defaults from configuration instead of
    ''' the stored record; if _ValidaAgregaOrigen fails, Agrega is not called and its error stays in
    ''' _Err.
    ''' </summary>
    Private Sub _AgregaOrigen(ByVal Origen As Origen_Class, ByVal OrigenImportacion As OrigenImportacion_Class)

        _ValidaAgregaOrigen(Origen, OrigenImportacion)
        If Not _Err Then
            Origen.Agrega()
            If Not Origen.Err Then
                _Err = False
                _ErrorStr = Nothing
                _RegistraBitacora(TipoIntercambio.CatalogoOrigenImportacion, "...... Agregado")
            Else
                _Err = Origen.Err
                _ErrorStr = Origen.ErrorStr
                _RegistraBitacora(TipoIntercambio.CatalogoOrigenImportacion, "...... " + _ErrorStr)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the cleaned staging row into a new Origen and dispatches on the afectacion code: A
    ''' adds, B deletes, C modifies. Any other code does nothing and leaves _Err as validation left
    ''' it, so the row is marked from that flag alone.
    ''' </summary>
    Private Sub _RegistraOrigen(ByVal OrigenImportacion As OrigenImportacion_Class)
        Dim _Origen As New Origen_Class

        ' A non-zero IDOrigenAux replaces the key; for example, IDOrigenAux 42 makes the Origen
        ' key "42" whatever IDOrigen holds.
        If OrigenImportacion.IDOrigenAux <> 0 Then
            _Origen.IDOrigen = CStr(OrigenImportacion.IDOrigenAux)
        Else
            _Origen.IDOrigen = OrigenImportacion.IDOrigen
        End If
        ' These may still be -1; _AgregaOrigen and _ModificaOrigen replace them before saving.
        _Origen.IDTipoOrigen = OrigenImportacion.IDTipoOrigen
        _Origen.IDPrioridad = OrigenImportacion.IDPrioridad
        _Origen.IDZona = OrigenImportacion.IDZona
        _Origen.Nombre = OrigenImportacion.Nombre
        _Origen.RazonSocial = OrigenImportacion.RazonSocial
        _Origen.RFC = OrigenImportacion.RFC
        _Origen.CalleNumero = OrigenImportacion.CalleNumero
        _Origen.ColoniaPoblacion = OrigenImportacion.ColoniaPoblacion
        _Origen.DelegacionMunicipio = OrigenImportacion.DelegacionMunicipio
        _Origen.EstadoFederativo = OrigenImportacion.EstadoFederativo
        _Origen.Pais = OrigenImportacion.Pais
        _Origen.CodigoPostal = OrigenImportacion.CodigoPostal
        _Origen.Lada = OrigenImportacion.Lada
        _Origen.Telefono1 = OrigenImportacion.Telefono1
        _Origen.Telefono2 = OrigenImportacion.Telefono2
        _Origen.Fax = OrigenImportacion.Fax
        _Origen.CorreoElectronico = OrigenImportacion.CorreoElectronico
        _Origen.Contacto = OrigenImportacion.Contacto
        _Origen.Observacion = OrigenImportacion.Observacion
        _Origen.Nota1 = OrigenImportacion.Nota1
        _Origen.Nota2 = OrigenImportacion.Nota2
        Select Case UCase(OrigenImportacion.IDTipoAfectacion)
            Case "A"
                _AgregaOrigen(_Origen, OrigenImportacion)
            Case "B"
                _EliminaOrigen(_Origen)
            Case "C"
                _ModificaOrigen(_Origen, OrigenImportacion)
        End Select
        _Origen = Nothing
    End Sub

    ''' <summary>
    ''' Handles one staging row: it checks the origin key and the type, priority and zone lookups,
    ''' cleans the text fields in place and registers the result. The checks are nested, so a
    ''' failing one skips cleaning and registration, but the row is still marked at the end from
    ''' whatever _Err holds.
    ''' </summary>
    Private Sub _ValidaOrigenImportacion(ByVal OrigenImportacion As OrigenImportacion_Class)
        ' GetValues returns Nothing for a missing key, so strProyecto must be present in
        ' appSettings or this line throws.
        Dim _Proyecto As String = CStr(System.Configuration.ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0))

        _RegistraBitacora(TipoIntercambio.CatalogoOrigenImportacion, "---> Origen: " + OrigenImportacion.IDOrigen + ", Afectacion: " + OrigenImportacion.IDTipoAfectacion)
        ' The trimmed key is used for validation and is also what _MarcaOrigenImportacion
        ' receives.
        If OrigenImportacion.IDOrigen <> Nothing Then OrigenImportacion.IDOrigen = OrigenImportacion.IDOrigen.Trim
        _ValidaOrigen(OrigenImportacion.IDOrigen, OrigenImportacion.IDOrigenAux, TipoIntercambio.CatalogoOrigenImportacion)
        If Not _Err Then
            If _ExisteTipoOrigen(OrigenImportacion.IDTipoOrigen, TipoIntercambio.CatalogoOrigenImportacion) Then
                If _ExistePrioridad(OrigenImportacion.IDPrioridad, TipoIntercambio.CatalogoOrigenImportacion) Then
                    If _ExisteZona(OrigenImportacion.IDZona, TipoIntercambio.CatalogoOrigenImportacion) Then
                        ' Nombre and RazonSocial come from CStr of columns read without a NULL
                        ' check, so Trim is called on them directly. A blank or whitespace-only
                        ' value is replaced by "Por Definir" and logged rather than rejected.
                        If OrigenImportacion.Nombre.Trim = Nothing Then
                            OrigenImportacion.Nombre = "Por Definir"
                            _RegistraBitacora(TipoIntercambio.CatalogoOrigenImportacion, "...... Falta definir el Nombre")
                        Else
                            ' Unlike the optional fields, Nombre and RazonSocial are not shortened
                            ' by Mid.
                            OrigenImportacion.Nombre = BuscaEliminaCadena("'", OrigenImportacion.Nombre.Trim)
                        End If
                        If OrigenImportacion.RazonSocial.Trim = Nothing Then
                            OrigenImportacion.RazonSocial = "Por Definir"
                            _RegistraBitacora(TipoIntercambio.CatalogoOrigenImportacion, "...... Falta definir la RazonSocial")
                        Else
                            OrigenImportacion.RazonSocial = BuscaEliminaCadena("'", OrigenImportacion.RazonSocial.Trim)
                        End If
                        ' Optional fields that are Nothing or "" are skipped. The others are
                        ' trimmed, passed through BuscaEliminaCadena with an apostrophe and cut by
                        ' Mid to their first 200 characters; a 250-character value becomes 200
                        ' characters, while a 40-character one is unchanged.
                        If OrigenImportacion.RFC <> Nothing Then
                            OrigenImportacion.RFC = Mid(BuscaEliminaCadena("'", OrigenImportacion.RFC.Trim), 1, 200)
                        End If
                        If OrigenImportacion.CalleNumero <> Nothing Then
                            OrigenImportacion.CalleNumero = Mid(BuscaEliminaCadena("'", OrigenImportacion.CalleNumero.Trim), 1, 200)
                        End If
                        If OrigenImportacion.ColoniaPoblacion <> Nothing Then
                            OrigenImportacion.ColoniaPoblacion = Mid(BuscaEliminaCadena("'", OrigenImportacion.ColoniaPoblacion.Trim), 1, 200)
                        End If
                        If OrigenImportacion.DelegacionMunicipio <> Nothing Then
                            OrigenImportacion.DelegacionMunicipio = Mid(BuscaEliminaCadena("'", OrigenImportacion.DelegacionMunicipio.Trim), 1, 200)
                        End If
                        If OrigenImportacion.EstadoFederativo <> Nothing Then
                            OrigenImportacion.EstadoFederativo = Mid(BuscaEliminaCadena("'", OrigenImportacion.EstadoFederativo.Trim), 1, 200)
                        End If
                        If OrigenImportacion.Pais <> Nothing Then
                            OrigenImportacion.Pais = Mid(BuscaEliminaCadena("'", OrigenImportacion.Pais.Trim), 1, 200)
                        End If
                        If OrigenImportacion.CodigoPostal <> Nothing Then
                            OrigenImportacion.CodigoPostal = Mid(BuscaEliminaCadena("'", OrigenImportacion.CodigoPostal.Trim), 1, 200)
                        End If
                        If OrigenImportacion.ColoniaPoblacion <> Nothing Then
                            OrigenImportacion.ColoniaPoblacion = Mid(BuscaEliminaCadena("'", OrigenImportacion.ColoniaPoblacion.Trim), 1, 200)
                        End If
                        If OrigenImportacion.Lada <> Nothing Then
                            OrigenImportacion.Lada = Mid(BuscaEliminaCadena("'", OrigenImportacion.Lada.Trim), 1, 200)
                        End If
                        If OrigenImportacion.Telefono1 <> Nothing Then
                            OrigenImportacion.Telefono1 = Mid(BuscaEliminaCadena("'", OrigenImportacion.Telefono1.Trim), 1, 200)
                        End If
                        If OrigenImportacion.Telefono2 <> Nothing Then
                            OrigenImportacion.Telefono2 = Mid(BuscaEliminaCadena("'", OrigenImportacion.Telefono2.Trim), 1, 200)
                        End If
                        If OrigenImportacion.Fax <> Nothing Then
                            OrigenImportacion.Fax = Mid(BuscaEliminaCadena("'", OrigenImportacion.Fax.Trim), 1, 200)
                        End If
                        If OrigenImportacion.CorreoElectronico <> Nothing Then
                            OrigenImportacion.CorreoElectronico = Mid(BuscaEliminaCadena("'", OrigenImportacion.CorreoElectronico.Trim), 1, 200)
                        End If
                        ' For the SERVICIAL project Contacto is cleared, matching
                        ' _DatosOrigenImportacion, which does not read that column there.
                        If _Proyecto <> "SERVICIAL" Then
                            If OrigenImportacion.Contacto <> Nothing Then
                                OrigenImportacion.Contacto = Mid(BuscaEliminaCadena("'", OrigenImportacion.Contacto.Trim), 1, 200)
                            End If
                        Else
                            OrigenImportacion.Contacto = Nothing
                        End If
                        If OrigenImportacion.CorreoElectronico <> Nothing Then
                            OrigenImportacion.CorreoElectronico = Mid(BuscaEliminaCadena("'", OrigenImportacion.CorreoElectronico.Trim), 1, 200)
                        End If
                        If OrigenImportacion.Observacion <> Nothing Then
                            OrigenImportacion.Observacion = Mid(BuscaEliminaCadena("'", OrigenImportacion.Observacion.Trim), 1, 200)
                        End If
                        If OrigenImportacion.Nota1 <> Nothing Then
                            ' The notes use a 100-character limit instead of 200.
                            OrigenImportacion.Nota1 = Mid(BuscaEliminaCadena("'", OrigenImportacion.Nota1.Trim), 1, 100)
                        End If
                        If OrigenImportacion.Nota2 <> Nothing Then
                            OrigenImportacion.Nota2 = Mid(BuscaEliminaCadena("'", OrigenImportacion.Nota2.Trim), 1, 100)
                        End If
                        ' Registration happens only after every lookup in the chain has passed.
                        _RegistraOrigen(OrigenImportacion)
                    End If
                End If
            End If
        End If
        ' Runs for every row, including one that failed a check, so such a row is still marked
        ' with the state taken from _Err.
        _MarcaOrigenImportacion(OrigenImportacion.IDOrigen, OrigenImportacion.IDTipoAfectacion, OrigenImportacion.FechaHora)
    End Sub

    ''' <summary>
    ''' Reads the staging rows in Migrado state and passes them one at a time, in order, to
    ''' _ValidaOrigenImportacion, reusing one OrigenImportacion_Class instance for every row. NULL
    ''' numeric columns become -1 and NULL text columns Nothing, the placeholders the add and modify
    ''' steps look for. The batch stops with _Err set after ValorMaximoProceso rows, and an empty
    ''' selection also sets _Err.
    ''' </summary>
    Private Sub _DatosOrigenImportacion()
        Dim _DataSet As System.Data.DataSet = Nothing
        Dim _DataTable As System.Data.DataTable = Nothing
        Dim _Proyecto As String = CStr(System.Configuration.ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0))
        Dim _OrigenImportacion As New OrigenImportacion_Class
        Dim _Indice As Integer = 0
        Dim _ValorMaximoProceso As Long

        ' _Err is tested right after this read, so a failed read of the setting skips the
        ' selection entirely.
        _ValorMaximoProceso = CLng(_ValorConfiguracionInterfaz("ValorMaximoProceso", TipoIntercambio.CatalogoOrigenImportacion))
        If Not _Err Then
            _OrigenImportacion.IDEstadoInterfazCondicion = EstadoInterfaz.Migrado
            _DataSet = _OrigenImportacion.Selecciona
            If Not _OrigenImportacion.Err Then
                ' _Indice is still 0 here, so this takes the first table of the result.
                _DataTable = _DataSet.Tables.Item(_Indice)
                If _DataTable.Rows.Count > 0 Then
                    For Each _DataRow As DataRow In _DataTable.Rows
                        ' Rows are addressed by _Indice, which advances in step with the For Each,
                        ' so each pass reads the current row. IDOrigen, Nombre, RazonSocial,
                        ' IDTipoAfectacion and DateTime are converted without a NULL check, and
                        ' CStr or CDate throws on DBNull.
                        _OrigenImportacion.IDOrigen = CStr(_DataTable.Rows(_Indice).Item("IDOrigen"))
                        ' IIf evaluates both arguments, which does no harm here because Item on a
                        ' NULL column returns DBNull without throwing; -1 marks type, priority and
                        ' zone as not supplied.
                        _OrigenImportacion.IDTipoOrigen = CInt(IIf(_DataTable.Rows(_Indice).IsNull("IDTipoOrigen"), -1, _DataTable.Rows(_Indice).Item("IDTipoOrigen")))
                        _OrigenImportacion.IDPrioridad = CInt(IIf(_DataTable.Rows(_Indice).IsNull("IDPrioridad"), -1, _DataTable.Rows(_Indice).Item("IDPrioridad")))
                        _OrigenImportacion.IDZona = CInt(IIf(_DataTable.Rows(_Indice).IsNull("IDZona"), -1, _DataTable.Rows(_Indice).Item("IDZona")))
                        _OrigenImportacion.Nombre = CStr(_DataTable.Rows(_Indice).Item("Nombre"))
                        _OrigenImportacion.RazonSocial = CStr(_DataTable.Rows(_Indice).Item("RazonSocial"))
                        _OrigenImportacion.RFC = CStr(IIf(_DataTable.Rows(_Indice).IsNull("RFC"), Nothing, _DataTable.Rows(_Indice).Item("RFC")))
                        _OrigenImportacion.CalleNumero = CStr(IIf(_DataTable.Rows(_Indice).IsNull("CalleNumero"), Nothing, _DataTable.Rows(_Indice).Item("CalleNumero")))
                        _OrigenImportacion.ColoniaPoblacion = CStr(IIf(_DataTable.Rows(_Indice).IsNull("ColoniaPoblacion"), Nothing, _DataTable.Rows(_Indice).Item("ColoniaPoblacion")))
                        _OrigenImportacion.DelegacionMunicipio = CStr(IIf(_DataTable.Rows(_Indice).IsNull("DelegacionMunicipio"), Nothing, _DataTable.Rows(_Indice).Item("DelegacionMunicipio")))
                        _OrigenImportacion.EstadoFederativo = CStr(IIf(_DataTable.Rows(_Indice).IsNull("EstadoFederativo"), Nothing, _DataTable.Rows(_Indice).Item("EstadoFederativo")))
                        _OrigenImportacion.Pais = CStr(IIf(_DataTable.Rows(_Indice).IsNull("Pais"), Nothing, _DataTable.Rows(_Indice).Item("Pais")))
                        _OrigenImportacion.CodigoPostal = CStr(IIf(_DataTable.Rows(_Indice).IsNull("CodigoPostal"), Nothing, _DataTable.Rows(_Indice).Item("CodigoPostal")))
                        _OrigenImportacion.Lada = CStr(IIf(_DataTable.Rows(_Indice).IsNull("Lada"), Nothing, _DataTable.Rows(_Indice).Item("Lada")))
                        _OrigenImportacion.Telefono1 = CStr(IIf(_DataTable.Rows(_Indice).IsNull("Telefono1"), Nothing, _DataTable.Rows(_Indice).Item("Telefono1")))
                        _OrigenImportacion.Telefono2 = CStr(IIf(_DataTable.Rows(_Indice).IsNull("Telefono2"), Nothing, _DataTable.Rows(_Indice).Item("Telefono2")))
                        _OrigenImportacion.Fax = CStr(IIf(_DataTable.Rows(_Indice).IsNull("Fax"), Nothing, _DataTable.Rows(_Indice).Item("Fax")))
                        _OrigenImportacion.CorreoElectronico = CStr(IIf(_DataTable.Rows(_Indice).IsNull("CorreoElectronico"), Nothing, _DataTable.Rows(_Indice).Item("CorreoElectronico")))
                        ' SERVICIAL installations skip the Contacto column and store Nothing.
                        If _Proyecto <> "SERVICIAL" Then
                            _OrigenImportacion.Contacto = CStr(IIf(_DataTable.Rows(_Indice).IsNull("Contacto"), Nothing, _DataTable.Rows(_Indice).Item("Contacto")))
                        Else
                            _OrigenImportacion.Contacto = Nothing
                        End If
                        _OrigenImportacion.Observacion = CStr(IIf(_DataTable.Rows(_Indice).IsNull("Observacion"), Nothing, _DataTable.Rows(_Indice).Item("Observacion")))
                        _OrigenImportacion.Nota1 = CStr(IIf(_DataTable.Rows(_Indice).IsNull("Nota1"), Nothing, _DataTable.Rows(_Indice).Item("Nota1")))
                        _OrigenImportacion.Nota2 = CStr(IIf(_DataTable.Rows(_Indice).IsNull("Nota2"), Nothing, _DataTable.Rows(_Indice).Item("Nota2")))
                        _OrigenImportacion.IDTipoAfectacion = CStr(_DataTable.Rows(_Indice).Item("IDTipoAfectacion"))
                        ' The DateTime column becomes the row's FechaHora, which
                        ' _MarcaOrigenImportacion uses to build the bounds of its update.
                        _OrigenImportacion.FechaHora = CDate(_DataTable.Rows(_Indice).Item("DateTime"))
                        _ValidaOrigenImportacion(_OrigenImportacion)
                        _Indice = _Indice + 1
                        ' The counter is checked after the row is processed. With
                        ' ValorMaximoProceso = 100, rows 0 to 99 are handled (100 rows) before
                        ' the loop stops. Unprocessed rows stay in Inicio for the next run.
                        If _Indice >= _ValorMaximoProceso Then
                            _Err = True
                            _ErrorStr = "Se llego al maximo numero de registros a procesar que son " + _ValorMaximoProceso.ToString + ". Ejecute de nuevo la interfaz"
                            _RegistraBitacora(TipoIntercambio.CatalogoOrigenImportacion, "...... " + _ErrorStr)
                            Exit For
                        End If
                    Next
                Else
                    ' An empty selection is reported as an error so the log shows there was
                    ' nothing to import.
                    _Err = True
                    _ErrorStr = "No hay origenes para importar en la entidad OrigenImportacion"
                    _RegistraBitacora(TipoIntercambio.CatalogoOrigenImportacion, "...... " + _ErrorStr)
                End If
            Else
                _Err = _OrigenImportacion.Err
                _ErrorStr = _OrigenImportacion.ErrorStr
                _RegistraBitacora(TipoIntercambio.CatalogoOrigenImportacion, "...... " + _ErrorStr)
            End If
        End If
        ' Disposal runs on every path, including when the selection failed and _DataSet was never
        ' assigned.
        If Not _DataSet Is Nothing Then
            _DataSet.Dispose()
            _DataSet = Nothing
        End If
        If Not _DataTable Is Nothing Then
            _DataTable.Dispose()
            _DataTable = Nothing
        End If
        _OrigenImportacion = Nothing
    End Sub

    ''' <summary>
    ''' Sets staging rows in ErrorImportacionExportacion back to Migrado, so the batch in
    ''' _DatosOrigenImportacion selects them again in this run.
    ''' </summary>
    Private Sub _ReprocesoOrigenImportacion()
        Dim _OrigenImportacion As New OrigenImportacion_Class

        _OrigenImportacion.IDEstadoInterfaz = EstadoInterfaz.Migrado
        _OrigenImportacion.IDEstadoInterfazCondicion = EstadoInterfaz.ErrorImportacionExportacion
        _OrigenImportacion.Modifica(OrigenImportacion_Class.TipoModificacion.CondicionEstadoInterfaz)
        If Not _OrigenImportacion.Err Then
            ' Success clears _Err, which also discards a failure left by
            ' _CancelaOrigenImportacionAntiguo, so that earlier failure does not block the import.
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _OrigenImportacion.Err
            _ErrorStr = _OrigenImportacion.ErrorStr
        End If
        _OrigenImportacion = Nothing
    End Sub

    ''' <summary>
    ''' Runs the retry step, then _ValidaZona, then the batch; each later step runs only when the
    ''' one before left _Err False, and the error that stopped the run is written to the log.
    ''' </summary>
    Private Sub _ControlaOrigenImportacion()
        _RegistraBitacora(TipoIntercambio.CatalogoOrigenImportacion, "//Reproceso anterior//")
        _ReprocesoOrigenImportacion()
        _RegistraBitacora(TipoIntercambio.CatalogoOrigenImportacion, "//Termina reproceso anterior//")
        If Not _Err Then
            _RegistraBitacora(TipoIntercambio.CatalogoOrigenImportacion, "//Inicia la Interfaz//")
            _ValidaZona()
            If Not _Err Then
                _DatosOrigenImportacion()
            Else
                _RegistraBitacora(TipoIntercambio.CatalogoOrigenImportacion, "...... " + _ErrorStr)
            End If
            _RegistraBitacora(TipoIntercambio.CatalogoOrigenImportacion, "//Termina la Interfaz//")
        Else
            _RegistraBitacora(TipoIntercambio.CatalogoOrigenImportacion, "...... " + _ErrorStr)
        End If
    End Sub

    ''' <summary>
    ''' Moves old staging rows to Cuarentena. The cutoff passed is _FechaHora minus
    ''' _DiasRegistroAntiguo days, so with 30 days the cutoff falls 30 days before the run's
    ''' timestamp. _DiasRegistroAntiguo must be set first, as CatalogoOrigen does.
    ''' </summary>
    Private Sub _CancelaOrigenImportacionAntiguo()
        Dim _OrigenImportacion As New OrigenImportacion_Class

        _OrigenImportacion.IDEstadoInterfaz = EstadoInterfaz.Cuarentena
        _OrigenImportacion.FechaHora = RestaDiaAFecha(_FechaHora, _DiasRegistroAntiguo)
        _OrigenImportacion.Modifica(OrigenImportacion_Class.TipoModificacion.CancelaOrigenAntiguo)
        If Not _OrigenImportacion.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _OrigenImportacion.Err
            _ErrorStr = _OrigenImportacion.ErrorStr
            _RegistraBitacora(TipoIntercambio.CatalogoOrigenImportacion, "...... " + _ErrorStr)
        End If
        _OrigenImportacion = Nothing
    End Sub

    ''' <summary>
    ''' Public entry that starts the log and moves staging rows from ErrorImportacionExportacion to
    ''' Cuarentena. If it runs before CatalogoOrigen, the rows it moves are left out of the retry
    ''' step and are not imported again.
    ''' </summary>
    Public Sub IniciaInterfazOrigenImportacion()
        Dim _OrigenImportacion As New OrigenImportacion_Class

        _InicializaBitacora(TipoIntercambio.CatalogoOrigenImportacion)
        _OrigenImportacion.IDEstadoInterfaz = EstadoInterfaz.Cuarentena
        _OrigenImportacion.IDEstadoInterfazCondicion = EstadoInterfaz.ErrorImportacionExportacion
        _OrigenImportacion.Modifica(OrigenImportacion_Class.TipoModificacion.CondicionEstadoInterfaz)
        If Not _OrigenImportacion.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _OrigenImportacion.Err
            _ErrorStr = _OrigenImportacion.ErrorStr
        End If
        _OrigenImportacion = Nothing
    End Sub

    ''' <summary>
    ''' Main public entry for one import run, and its order matters: start the log, read the age
    ''' limit, cancel old rows, then let _ControlaOrigenImportacion retry error rows and import
    ''' Migrado rows. A failed cancellation is only logged, and the run goes on.
    ''' </summary>
    Public Sub CatalogoOrigen()
        ' GetValues returns Nothing for a missing key, so InterfazConfig must be present in
        ' appSettings or GetValue(0) throws.
        Dim _RutaConfiguracionInterfaz As String = CStr(System.Configuration.ConfigurationSettings.AppSettings.GetValues("InterfazConfig").GetValue(0))

        _InicializaBitacora(TipoIntercambio.CatalogoOrigenImportacion)
        ' The day count goes into the shared _DiasRegistroAntiguo field, which
        ' _CancelaOrigenImportacionAntiguo reads for its cutoff.
        _DiasRegistroAntiguo = CInt(_ValorConfiguracionInterfaz("RestaDiasRegistroAntiguo", TipoIntercambio.CatalogoOrigenImportacion))
        _RegistraBitacora(TipoIntercambio.CatalogoOrigenImportacion, "//Cancela origen antiguo//")
        _CancelaOrigenImportacionAntiguo()
        _RegistraBitacora(TipoIntercambio.CatalogoOrigenImportacion, "//Termina cancela documento antiguo//")
        If _Err Then
            _RegistraBitacora(TipoIntercambio.CatalogoOrigenImportacion, "...... Error, no se realizo la cancelacion de origenes antiguos de " + CStr(_DiasRegistroAntiguo) + " dias del dia de hoy hacia atras")
        End If
        _ControlaOrigenImportacion()
    End Sub

End Class
