''' <summary>
''' Imports destination records from a staging table into the destination catalog and marks each
''' staging row with its outcome. CatalogoDestino is the entry point. It sends staging rows past a
''' configured age to Cuarentena, then _ControlaDestinoImportacion returns earlier failures to
''' Migrado, validates zones and hands off to _DatosDestinoImportacion, which reads Migrado rows up
''' to a configured limit. Each row goes through _ValidaDestinoImportacion for checks and text
''' cleanup, then _RegistraDestino to add, delete or modify the catalog entry by its afectacion
''' code, then _MarcaDestinoImportacion to record the result. The steps communicate through the
''' inherited _Err and _ErrorStr fields, so each step's outcome decides whether the next one runs
''' and which state the row receives.
''' </summary>
Public Class InterfazDestinoImportacion_Class
    Inherits InterfazComun_Class

    ''' <summary>
    ''' Catalog type codes; only Cliente is used here, as the type given to a new destination when
    ''' no IDTipoDestino is configured.
    ''' </summary>
    Private Enum TipoDestino
        Proveedor = 1
        Produccion = 2
        Bodega = 3
        Cliente = 4
    End Enum

    ''' <summary>
    ''' Writes the outcome of one staging row back to the staging table, using the _Err value left
    ''' by the preceding steps. For the CondicionDestinoEdoIntFecha update, the object carries the
    ''' destination ID, the Migrado condition state and two time bounds built from
    ''' _FechaHoraCondicion by AgregaHoraAFecha.
    ''' </summary>
    Private Sub _MarcaDestinoImportacion(ByVal _IDDestino As String, ByVal _IDTipoAfectacion As String, ByVal _FechaHoraCondicion As Date)
        Dim DestinoImportacion As New DestinoImportacion_Class
        DestinoImportacion.IDDestino = _IDDestino
        ' The Migrado value here is the condition on the rows to update, separate from
        ' IDEstadoInterfaz, which is the state written.
        DestinoImportacion.IDEstadoInterfazCondicion = EstadoInterfaz.Migrado
        DestinoImportacion.FechaHora = _FechaHora
        DestinoImportacion.FechaHoraInicial = AgregaHoraAFecha(_FechaHoraCondicion, 0, 0, 0)
        DestinoImportacion.FechaHoraFinal = AgregaHoraAFecha(_FechaHoraCondicion, 0, 0, 1)

        ' A "B" row that ended with an error goes to Cuarentena instead of the error state. Any
        ' success goes to ImportadoExportado, and any other failure goes to
        ' ErrorImportacionExportacion. Example: "b" with _Err True gives Cuarentena, because UCase
        ' makes the test case-insensitive. "C" with _Err True gives ErrorImportacionExportacion,
        ' which the next run's reprocess step returns to Migrado.
        If UCase(_IDTipoAfectacion) = "B" And _Err Then
            DestinoImportacion.IDEstadoInterfaz = EstadoInterfaz.Cuarentena
        ElseIf Not _Err Then
            DestinoImportacion.IDEstadoInterfaz = EstadoInterfaz.ImportadoExportado
        Else
            DestinoImportacion.IDEstadoInterfaz = EstadoInterfaz.ErrorImportacionExportacion
        End If

        DestinoImportacion.Modifica(DestinoImportacion_Class.TipoModificacion.CondicionDestinoEdoIntFecha)
        ' The log line reflects the state that was written. If the update itself fails, its error
        ' replaces _Err and is logged instead.
        If Not DestinoImportacion.Err Then
            Select Case DestinoImportacion.IDEstadoInterfaz
                Case EstadoInterfaz.ImportadoExportado
                    _RegistraBitacora(TipoIntercambio.CatalogoDestinoImportacion, "---> Importado")
                Case EstadoInterfaz.ErrorImportacionExportacion
                    _RegistraBitacora(TipoIntercambio.CatalogoDestinoImportacion, "---> Error Importacion")
                Case EstadoInterfaz.Cuarentena
                    _RegistraBitacora(TipoIntercambio.CatalogoDestinoImportacion, "---> Cuarentena")
            End Select
        Else
            _Err = DestinoImportacion.Err
            _ErrorStr = DestinoImportacion.ErrorStr
            _RegistraBitacora(TipoIntercambio.CatalogoDestinoImportacion, "...... " & _ErrorStr)
        End If

        DestinoImportacion = Nothing
    End Sub
    ''' <summary>
    ''' For a modification ("C"), fills any field that arrived as -1 (null in the staging row) from
    ''' the destination as currently stored. This way the update keeps the existing type, priority
    ''' and zone instead of writing -1. The stored record is looked up by
    ''' DestinoImportacion.IDDestino, not by IDDestinoAux.
    ''' </summary>
    Private Sub _ValidaModificaDestino(ByVal Destino As Destino_Class, ByVal DestinoImportacion As DestinoImportacion_Class)
        Dim Destino1 As New Destino_Class
        Destino1.IDDestino = DestinoImportacion.IDDestino
        Destino1.SeleccionaProceso()
        If Not Destino1.Err Then
            ' Success clears _Err so _ModificaDestino goes on to Modifica. A failed lookup leaves
            ' _Err set, and the update is skipped.
            _Err = False
            _ErrorStr = Nothing
            If DestinoImportacion.IDTipoDestino = -1 Then
                Destino.IDTipoDestino = Destino1.IDTipoDestino
            End If
            If DestinoImportacion.IDPrioridad = -1 Then
                Destino.IDPrioridad = Destino1.IDPrioridad
            End If
            If DestinoImportacion.IDZona = -1 Then
                Destino.IDZona = Destino1.IDZona
            End If
        Else
            _Err = Destino1.Err
            _ErrorStr = Destino1.ErrorStr
            _RegistraBitacora(TipoIntercambio.CatalogoDestinoImportacion, "...... " & _ErrorStr)
        End If
    End Sub
    ''' <summary>
    ''' For an addition ("A"), supplies type, priority and zone when they arrived as -1. Values come
    ''' from the interface configuration when set, otherwise from built-in defaults. Settings are
    ''' read as strings and converted with CInt. A non-numeric value throws, is caught and logged,
    ''' and sets _Err, so no defaults are applied and _AgregaDestino skips the insert.
    ''' </summary>
    Private Sub _ValidaAgregaDestino(ByVal Destino As Destino_Class, ByVal DestinoImportacion As DestinoImportacion_Class)
        Dim ValorStr As String
        Dim _IDTipoDestino As Integer
        Dim _IDPrioridad As Integer
        Dim _IDZona As Integer

        Try
            ValorStr = _ValorConfiguracionInterfaz("IDTipoDestino", TipoIntercambio.CatalogoDestinoImportacion)
            ' A missing setting leaves the Integer at its default 0. The Finally block treats 0 as
            ' unset, because comparing an Integer to Nothing compares it to 0.
            If ValorStr <> Nothing Then _IDTipoDestino = CInt(ValorStr)

            ValorStr = _ValorConfiguracionInterfaz("IDPrioridadDestino", TipoIntercambio.CatalogoDestinoImportacion)
            If ValorStr <> Nothing Then _IDPrioridad = CInt(ValorStr)

            ValorStr = _ValorConfiguracionInterfaz("IDZonaDestino", TipoIntercambio.CatalogoDestinoImportacion)
            If ValorStr <> Nothing Then _IDZona = CInt(ValorStr)

            _Err = False
            _ErrorStr = Nothing
        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message
            _RegistraBitacora(TipoIntercambio.CatalogoDestinoImportacion, "...... " & _ErrorStr)
        Finally
            ' The defaults run in Finally, but only when nothing above failed. Example: with the
            ' IDTipoDestino setting absent and a staging type of -1, the type becomes Cliente (4).
            ' A setting of "2" gives 2 only if _ExisteTipoDestino confirms it; otherwise Destino
            ' keeps the -1 copied from the staging row. A configured 0 behaves like an absent
            ' setting.
            If Not _Err Then
                If DestinoImportacion.IDTipoDestino = -1 Then
                    If _IDTipoDestino <> Nothing Then
                        If _ExisteTipoDestino(_IDTipoDestino, TipoIntercambio.CatalogoDestinoImportacion) Then
                            Destino.IDTipoDestino = _IDTipoDestino
                        End If
                    Else
                        Destino.IDTipoDestino = TipoDestino.Cliente
                    End If
                End If

                ' Each later block checks _Err again, so an existence check above that sets _Err
                ' stops the remaining ones.
                If Not _Err Then
                    If DestinoImportacion.IDPrioridad = -1 Then
                        If _IDPrioridad <> Nothing Then
                            If _ExistePrioridad(_IDPrioridad, TipoIntercambio.CatalogoDestinoImportacion) Then
                                Destino.IDPrioridad = _IDPrioridad
                            End If
                        Else
                            ' A missing priority setting defaults to Prioridad.Alta.
                            Destino.IDPrioridad = Prioridad.Alta
                        End If
                    End If
                End If

                If Not _Err Then
                    If DestinoImportacion.IDZona = -1 Then
                        ' Zone has no built-in default; without a configured value the destination
                        ' keeps the -1 from the staging row.
                        If _IDZona <> Nothing Then
                            If _ExisteZona(_IDZona, TipoIntercambio.CatalogoDestinoImportacion) Then
                                Destino.IDZona = _IDZona
                            End If
                        End If
                    End If
                End If

            End If
        End Try
    End Sub

    ''' <summary>
    ''' Resolves -1 fields from the stored record, then updates it. _Err and _ErrorStr end with the
    ''' update's result, and a log line records either Modificado or the error text.
    ''' </summary>
    Private Sub _ModificaDestino(ByVal Destino As Destino_Class, ByVal DestinoImportacion As DestinoImportacion_Class)
        _ValidaModificaDestino(Destino, DestinoImportacion)
        If Not _Err Then
            Destino.Modifica()
            If Not Destino.Err Then
                _Err = False
                _ErrorStr = Nothing
                _RegistraBitacora(TipoIntercambio.CatalogoDestinoImportacion, "...... Modificado")
            Else
                _Err = Destino.Err
                _ErrorStr = Destino.ErrorStr
                _RegistraBitacora(TipoIntercambio.CatalogoDestinoImportacion, "...... " & _ErrorStr)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Deletes the destination by the ID set in _RegistraDestino, with no validation step before
    ''' it. The result goes to _Err for _MarcaDestinoImportacion to turn into a state.
    ''' </summary>
    Private Sub _EliminaDestino(ByVal Destino As Destino_Class)
        Destino.Elimina()
        If Not Destino.Err Then
            _Err = False
            _ErrorStr = Nothing
            _RegistraBitacora(TipoIntercambio.CatalogoDestinoImportacion, "...... Eliminado")
        Else
            _Err = Destino.Err
            _ErrorStr = Destino.ErrorStr
            _RegistraBitacora(TipoIntercambio.CatalogoDestinoImportacion, "...... " & _ErrorStr)
        End If
    End Sub
    ''' <summary>
    ''' Applies configured or default type, priority and zone, then inserts. If that step set _Err,
    ''' the insert is not attempted and the error stands for the marking step.
    ''' </summary>
    Private Sub _AgregaDestino(ByVal Destino As Destino_Class, ByVal DestinoImportacion As DestinoImportacion_Class)
        _ValidaAgregaDestino(Destino, DestinoImportacion)
        If Not _Err Then
            Destino.Agrega()
            If Not Destino.Err Then
                _Err = False
                _ErrorStr = Nothing
                _RegistraBitacora(TipoIntercambio.CatalogoDestinoImportacion, "...... Agregado")
            Else
                _Err = Destino.Err
                _ErrorStr = Destino.ErrorStr
                _RegistraBitacora(TipoIntercambio.CatalogoDestinoImportacion, "...... " & _ErrorStr)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the cleaned staging row into a catalog object and dispatches on the afectacion code.
    ''' </summary>
    Private Sub _RegistraDestino(ByVal DestinoImportacion As DestinoImportacion_Class)
        Dim Destino As New Destino_Class
        ' IDDestinoAux, when it is not empty, is used as the catalog key instead of IDDestino. The
        ' staging row is still marked later by IDDestino.
        If DestinoImportacion.IDDestinoAux <> Nothing Then
            Destino.IDDestino = DestinoImportacion.IDDestinoAux
        Else
            Destino.IDDestino = DestinoImportacion.IDDestino
        End If
        ' Type, priority and zone may still be -1 here; the add and modify paths replace them
        ' before saving.
        Destino.IDTipoDestino = DestinoImportacion.IDTipoDestino
        Destino.IDPrioridad = DestinoImportacion.IDPrioridad
        Destino.IDZona = DestinoImportacion.IDZona
        Destino.Nombre = DestinoImportacion.Nombre
        Destino.RazonSocial = DestinoImportacion.RazonSocial
        Destino.RFC = DestinoImportacion.RFC
        Destino.CalleNumero = DestinoImportacion.CalleNumero
        Destino.ColoniaPoblacion = DestinoImportacion.ColoniaPoblacion
        Destino.DelegacionMunicipio = DestinoImportacion.DelegacionMunicipio
        Destino.EstadoFederativo = DestinoImportacion.EstadoFederativo
        Destino.Pais = DestinoImportacion.Pais
        Destino.CodigoPostal = DestinoImportacion.CodigoPostal
        Destino.Lada = DestinoImportacion.Lada
        Destino.Telefono1 = DestinoImportacion.Telefono1
        Destino.Telefono2 = DestinoImportacion.Telefono2
        Destino.Fax = DestinoImportacion.Fax
        Destino.CorreoElectronico = DestinoImportacion.CorreoElectronico
        Destino.Contacto = DestinoImportacion.Contacto
        Destino.Observacion = DestinoImportacion.Observacion
        Destino.Nota1 = DestinoImportacion.Nota1
        Destino.Nota2 = DestinoImportacion.Nota2

        ' Codes compare case-insensitively. Any code other than A, B or C matches no case, so
        ' nothing is written to the catalog and _Err keeps whatever value validation left.
        Select Case UCase(DestinoImportacion.IDTipoAfectacion)
            Case "A"
                _AgregaDestino(Destino, DestinoImportacion)
            Case "B"
                _EliminaDestino(Destino)
            Case "C"
                _ModificaDestino(Destino, DestinoImportacion)
        End Select

        Destino = Nothing
    End Sub
    ''' <summary>
    ''' Checks and normalizes one staging row and writes it to the catalog when every check passes.
    ''' It always calls the marking step afterwards, whether the row succeeded or not.
    ''' </summary>
    Private Sub _ValidaDestinoImportacion(ByVal DestinoImportacion As DestinoImportacion_Class)
        ' The project name from the strProyecto app setting decides below whether Contacto is
        ' kept.
        Dim ProyectoStr As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0)

        _RegistraBitacora(TipoIntercambio.CatalogoDestinoImportacion, "---> Destino: " & DestinoImportacion.IDDestino & ", Afectacion: " & DestinoImportacion.IDTipoAfectacion)
        If DestinoImportacion.IDDestino <> Nothing Then
            ' Only the ID is trimmed before the lookup; the descriptive fields are trimmed further
            ' down.
            DestinoImportacion.IDDestino = DestinoImportacion.IDDestino.Trim()
        End If
        ' _ValidaDestino sets _Err for an unusable ID. The nested existence checks then guard the
        ' catalog write: if any returns False, the write is skipped, but the row is still marked
        ' with whatever _Err holds.
        _ValidaDestino(DestinoImportacion.IDDestino, DestinoImportacion.IDDestinoAux, TipoIntercambio.CatalogoDestinoImportacion)
        If Not _Err Then
            If _ExisteTipoDestino(DestinoImportacion.IDTipoDestino, TipoIntercambio.CatalogoDestinoImportacion) Then
                If _ExistePrioridad(DestinoImportacion.IDPrioridad, TipoIntercambio.CatalogoDestinoImportacion) Then
                    If _ExisteZona(DestinoImportacion.IDZona, TipoIntercambio.CatalogoDestinoImportacion) Then
                        ' Nombre and RazonSocial are required. A blank value is replaced by "Por
                        ' Definir" and logged rather than rejected. A non-blank value is trimmed
                        ' and passed through BuscaEliminaCadena with a single quote. These two
                        ' fields are not length-limited here.
                        If DestinoImportacion.Nombre.Trim() = Nothing Then
                            DestinoImportacion.Nombre = "Por Definir"
                            _RegistraBitacora(TipoIntercambio.CatalogoDestinoImportacion, "...... Falta definir el Nombre")
                        Else
                            DestinoImportacion.Nombre = BuscaEliminaCadena("'", DestinoImportacion.Nombre.Trim())
                        End If

                        If DestinoImportacion.RazonSocial.Trim() = Nothing Then
                            DestinoImportacion.RazonSocial = "Por Definir"
                            _RegistraBitacora(TipoIntercambio.CatalogoDestinoImportacion, "...... Falta definir la RazonSocial")
                        Else
                            DestinoImportacion.RazonSocial = BuscaEliminaCadena("'", DestinoImportacion.RazonSocial.Trim())
                        End If

                        ' Optional text fields are processed only when non-empty. Each is trimmed,
                        ' passed through BuscaEliminaCadena with a single quote, and cut by Mid to
                        ' its first 200 characters. Example: a 230-character value keeps
                        ' characters 1 to 200, and a 50-character value is unchanged.
                        If Not DestinoImportacion.RFC = Nothing Then
                            DestinoImportacion.RFC = Mid(BuscaEliminaCadena("'", DestinoImportacion.RFC.Trim()), 1, 200)
                        End If

                        If Not DestinoImportacion.CalleNumero = Nothing Then
                            DestinoImportacion.CalleNumero = Mid(BuscaEliminaCadena("'", DestinoImportacion.CalleNumero.Trim()), 1, 200)
                        End If

                        If Not DestinoImportacion.ColoniaPoblacion = Nothing Then
                            DestinoImportacion.ColoniaPoblacion = Mid(BuscaEliminaCadena("'", DestinoImportacion.ColoniaPoblacion.Trim()), 1, 200)
                        End If

                        If Not DestinoImportacion.DelegacionMunicipio = Nothing Then
                            DestinoImportacion.DelegacionMunicipio = Mid(BuscaEliminaCadena("'", DestinoImportacion.DelegacionMunicipio.Trim()), 1, 200)
                        End If

                        If Not DestinoImportacion.EstadoFederativo = Nothing Then
                            DestinoImportacion.EstadoFederativo = Mid(BuscaEliminaCadena("'", DestinoImportacion.EstadoFederativo.Trim()), 1, 200)
                        End If

                        If Not DestinoImportacion.Pais = Nothing Then
                            DestinoImportacion.Pais = Mid(BuscaEliminaCadena("'", DestinoImportacion.Pais.Trim()), 1, 200)
                        End If

                        If Not DestinoImportacion.CodigoPostal = Nothing Then
                            DestinoImportacion.CodigoPostal = Mid(BuscaEliminaCadena("'", DestinoImportacion.CodigoPostal.Trim()), 1, 200)
                        End If

                        If Not DestinoImportacion.ColoniaPoblacion = Nothing Then
                            DestinoImportacion.ColoniaPoblacion = Mid(BuscaEliminaCadena("'", DestinoImportacion.ColoniaPoblacion.Trim()), 1, 200)
                        End If

                        If Not DestinoImportacion.Lada = Nothing Then
                            DestinoImportacion.Lada = Mid(BuscaEliminaCadena("'", DestinoImportacion.Lada.Trim()), 1, 200)
                        End If

                        If Not DestinoImportacion.Telefono1 = Nothing Then
                            DestinoImportacion.Telefono1 = Mid(BuscaEliminaCadena("'", DestinoImportacion.Telefono1.Trim()), 1, 200)
                        End If

                        If Not DestinoImportacion.Telefono2 = Nothing Then
                            DestinoImportacion.Telefono2 = Mid(BuscaEliminaCadena("'", DestinoImportacion.Telefono2.Trim()), 1, 200)
                        End If

                        If Not DestinoImportacion.Fax = Nothing Then
                            DestinoImportacion.Fax = Mid(BuscaEliminaCadena("'", DestinoImportacion.Fax.Trim()), 1, 200)
                        End If

                        If Not DestinoImportacion.CorreoElectronico = Nothing Then
                            DestinoImportacion.CorreoElectronico = Mid(BuscaEliminaCadena("'", DestinoImportacion.CorreoElectronico.Trim()), 1, 200)
                        End If

                        ' When the configured project equals the named project, Contacto is
                        ' cleared; otherwise it is cleaned like the other fields. The loader
                        ' applies the same rule, so for that project the field is empty on both
                        ' paths.
                        If ProyectoStr <> "SERVICIAL" Then
                            If DestinoImportacion.Contacto <> Nothing Then
                                DestinoImportacion.Contacto = Mid(BuscaEliminaCadena("'", DestinoImportacion.Contacto.Trim()), 1, 200)
                            End If
                        Else
                            DestinoImportacion.Contacto = Nothing
                        End If

                        If Not DestinoImportacion.CorreoElectronico = Nothing Then
                            DestinoImportacion.CorreoElectronico = Mid(BuscaEliminaCadena("'", DestinoImportacion.CorreoElectronico.Trim()), 1, 200)
                        End If

                        If Not DestinoImportacion.Observacion = Nothing Then
                            DestinoImportacion.Observacion = Mid(BuscaEliminaCadena("'", DestinoImportacion.Observacion.Trim()), 1, 200)
                        End If

                        ' The two notes are cut to 100 characters instead of 200.
                        If Not DestinoImportacion.Nota1 = Nothing Then
                            DestinoImportacion.Nota1 = Mid(BuscaEliminaCadena("'", DestinoImportacion.Nota1.Trim()), 1, 100)
                        End If

                        If Not DestinoImportacion.Nota2 = Nothing Then
                            DestinoImportacion.Nota2 = Mid(BuscaEliminaCadena("'", DestinoImportacion.Nota2.Trim()), 1, 100)
                        End If

                        ' Reached only after all existence checks pass and the fields are cleaned.
                        _RegistraDestino(DestinoImportacion)

                    End If
                End If
            End If
        End If
        ' Runs for every row regardless of the checks above. It turns the _Err value left by
        ' validation or the catalog operation into the row's final state.
        _MarcaDestinoImportacion(DestinoImportacion.IDDestino, DestinoImportacion.IDTipoAfectacion, DestinoImportacion.FechaHora)
    End Sub

    ''' <summary>
    ''' Loads staging rows still in Migrado state and feeds them one at a time through validation,
    ''' catalog write and marking, stopping after ValorMaximoProceso rows. A single
    ''' DestinoImportacion object is reused for all rows. Every property is therefore reassigned on
    ''' each pass, with nullable columns set explicitly to -1 or Nothing, so values from one row do
    ''' not carry into the next.
    ''' </summary>
    Private Sub _DatosDestinoImportacion()
        Dim DestinoImportacionDs As DataSet
        Dim DestinoImportacionTb As DataTable
        Dim DestinoImportacionRow As DataRow
        Dim ProyectoStr As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0)
        Dim DestinoImportacion As New DestinoImportacion_Class
        Dim totitemsi As Integer = 0
        Dim _LimiteItems As Long

        ' The limit comes from configuration as text and is converted implicitly to Long. If the
        ' read sets _Err, nothing is selected.
        _LimiteItems = _ValorConfiguracionInterfaz("ValorMaximoProceso", TipoIntercambio.CatalogoDestinoImportacion)

        If Not _Err Then
            ' Selects only rows in Migrado state, which includes rows returned from the error
            ' state by the reprocess step.
            DestinoImportacion.IDEstadoInterfazCondicion = EstadoInterfaz.Migrado

            DestinoImportacionDs = DestinoImportacion.Selecciona()
            If Not DestinoImportacion.Err Then
                ' totitemsi is 0 at this point, so this takes the first table of the result.
                DestinoImportacionTb = DestinoImportacionDs.Tables(totitemsi)
                If DestinoImportacionTb.Rows.Count > 0 Then
                    For Each DestinoImportacionRow In DestinoImportacionTb.Rows
                        ' Rows are read by the totitemsi index rather than by the loop variable.
                        ' Because the counter grows by one on each pass, both refer to the same
                        ' row.
                        DestinoImportacion.IDDestino = DestinoImportacionTb.Rows(totitemsi)("IDDestino")
                        ' A null type, priority or zone becomes -1, meaning "not supplied". The
                        ' add path then fills it from configuration or defaults, and the modify
                        ' path from the stored record.
                        DestinoImportacion.IDTipoDestino = IIf(DestinoImportacionTb.Rows(totitemsi).IsNull("IDTipoDestino"), -1, DestinoImportacionTb.Rows(totitemsi)("IDTipoDestino"))
                        DestinoImportacion.IDPrioridad = IIf(DestinoImportacionTb.Rows(totitemsi).IsNull("IDPrioridad"), -1, DestinoImportacionTb.Rows(totitemsi)("IDPrioridad"))
                        DestinoImportacion.IDZona = IIf(DestinoImportacionTb.Rows(totitemsi).IsNull("IDZona"), -1, DestinoImportacionTb.Rows(totitemsi)("IDZona"))
                        DestinoImportacion.Nombre = DestinoImportacionTb.Rows(totitemsi)("Nombre")
                        DestinoImportacion.RazonSocial = DestinoImportacionTb.Rows(totitemsi)("RazonSocial")
                        ' Other nullable text columns become Nothing, which the cleanup in
                        ' _ValidaDestinoImportacion skips.
                        DestinoImportacion.RFC = IIf(DestinoImportacionTb.Rows(totitemsi).IsNull("RFC"), Nothing, DestinoImportacionTb.Rows(totitemsi)("RFC"))
                        DestinoImportacion.CalleNumero = IIf(DestinoImportacionTb.Rows(totitemsi).IsNull("CalleNumero"), Nothing, DestinoImportacionTb.Rows(totitemsi)("CalleNumero"))
                        DestinoImportacion.ColoniaPoblacion = IIf(DestinoImportacionTb.Rows(totitemsi).IsNull("ColoniaPoblacion"), Nothing, DestinoImportacionTb.Rows(totitemsi)("ColoniaPoblacion"))
                        DestinoImportacion.DelegacionMunicipio = IIf(DestinoImportacionTb.Rows(totitemsi).IsNull("DelegacionMunicipio"), Nothing, DestinoImportacionTb.Rows(totitemsi)("DelegacionMunicipio"))
                        DestinoImportacion.EstadoFederativo = IIf(DestinoImportacionTb.Rows(totitemsi).IsNull("EstadoFederativo"), Nothing, DestinoImportacionTb.Rows(totitemsi)("EstadoFederativo"))
                        DestinoImportacion.Pais = IIf(DestinoImportacionTb.Rows(totitemsi).IsNull("Pais"), Nothing, DestinoImportacionTb.Rows(totitemsi)("Pais"))
                        DestinoImportacion.CodigoPostal = IIf(DestinoImportacionTb.Rows(totitemsi).IsNull("CodigoPostal"), Nothing, DestinoImportacionTb.Rows(totitemsi)("CodigoPostal"))
                        DestinoImportacion.Lada = IIf(DestinoImportacionTb.Rows(totitemsi).IsNull("Lada"), Nothing, DestinoImportacionTb.Rows(totitemsi)("Lada"))
                        DestinoImportacion.Telefono1 = IIf(DestinoImportacionTb.Rows(totitemsi).IsNull("Telefono1"), Nothing, DestinoImportacionTb.Rows(totitemsi)("Telefono1"))
                        DestinoImportacion.Telefono2 = IIf(DestinoImportacionTb.Rows(totitemsi).IsNull("Telefono2"), Nothing, DestinoImportacionTb.Rows(totitemsi)("Telefono2"))
                        DestinoImportacion.Fax = IIf(DestinoImportacionTb.Rows(totitemsi).IsNull("Fax"), Nothing, DestinoImportacionTb.Rows(totitemsi)("Fax"))
                        DestinoImportacion.CorreoElectronico = IIf(DestinoImportacionTb.Rows(totitemsi).IsNull("CorreoElectronico"), Nothing, DestinoImportacionTb.Rows(totitemsi)("CorreoElectronico"))
                        If ProyectoStr <> "SERVICIAL" Then
                            DestinoImportacion.Contacto = IIf(DestinoImportacionTb.Rows(totitemsi).IsNull("Contacto"), Nothing, DestinoImportacionTb.Rows(totitemsi)("Contacto"))
                        Else
                            DestinoImportacion.Contacto = Nothing
                        End If
                        DestinoImportacion.Observacion = IIf(DestinoImportacionTb.Rows(totitemsi).IsNull("Observacion"), Nothing, DestinoImportacionTb.Rows(totitemsi)("Observacion"))
                        DestinoImportacion.Nota1 = IIf(DestinoImportacionTb.Rows(totitemsi).IsNull("Nota1"), Nothing, DestinoImportacionTb.Rows(totitemsi)("Nota1"))
                        DestinoImportacion.Nota2 = IIf(DestinoImportacionTb.Rows(totitemsi).IsNull("Nota2"), Nothing, DestinoImportacionTb.Rows(totitemsi)("Nota2"))
                        DestinoImportacion.IDTipoAfectacion = DestinoImportacionTb.Rows(totitemsi)("IDTipoAfectacion")
                        ' The row's DateTime column is kept so _MarcaDestinoImportacion can bound
                        ' its update by this row's time.
                        DestinoImportacion.FechaHora = DestinoImportacionTb.Rows(totitemsi)("DateTime")


                        _ValidaDestinoImportacion(DestinoImportacion)
                        totitemsi = totitemsi + 1
                        ' Example: with ValorMaximoProceso at 100 and 250 staged rows, the loop
                        ' stops after the 100th row and sets _Err with a message to run again. The
                        ' other 150 rows stay Migrado for the next run. A limit of 0 or less still
                        ' processes one row before stopping.
                        If totitemsi >= _LimiteItems Then
                            _Err = True
                            _ErrorStr = "Se llego al maximo numero de registros a procesar que son " & _LimiteItems.ToString() & ". Ejecute de nuevo la interfaz"
                            _RegistraBitacora(TipoIntercambio.CatalogoDestinoImportacion, "...... " & _ErrorStr)
                            Exit For
                        End If
                    Next DestinoImportacionRow
                Else
                    ' An empty selection is reported as an error and logged.
                    _Err = True
                    _ErrorStr = "No hay destinos para importar en la entidad DestinoImportacion"
                    _RegistraBitacora(TipoIntercambio.CatalogoDestinoImportacion, "...... " & _ErrorStr)
                End If
            Else
                _Err = DestinoImportacion.Err
                _ErrorStr = DestinoImportacion.ErrorStr
                _RegistraBitacora(TipoIntercambio.CatalogoDestinoImportacion, "...... " & _ErrorStr)
            End If
        End If

        ' The DataSet and table are disposed only if they were assigned; they are not assigned
        ' when the selection fails or the limit read sets _Err.
        If Not (DestinoImportacionDs Is Nothing) Then
            DestinoImportacionDs.Dispose()
            DestinoImportacionDs = Nothing
        End If
        If Not (DestinoImportacionTb Is Nothing) Then
            DestinoImportacionTb.Dispose()
            DestinoImportacionTb = Nothing
        End If

        DestinoImportacion = Nothing
    End Sub
    ''' <summary>
    ''' Moves staging rows in ErrorImportacionExportacion back to Migrado so the pass that follows
    ''' retries them. Its outcome replaces _Err either way, which also clears any error left by the
    ''' cancellation step.
    ''' </summary>
    Private Sub _ReprocesoDestinoImportacion()
        Dim DestinoImportacion As New DestinoImportacion_Class
        DestinoImportacion.IDEstadoInterfaz = EstadoInterfaz.Migrado
        DestinoImportacion.IDEstadoInterfazCondicion = EstadoInterfaz.ErrorImportacionExportacion
        DestinoImportacion.Modifica(DestinoImportacion_Class.TipoModificacion.CondicionEstadoInterfaz)
        If Not DestinoImportacion.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = DestinoImportacion.Err
            _ErrorStr = DestinoImportacion.ErrorStr
        End If
        DestinoImportacion = Nothing
    End Sub

    ''' <summary>
    ''' Runs one import pass: reprocess earlier failures, check zones with _ValidaZona, then load
    ''' and process rows. A failure in reprocessing or zone validation is logged, and the load is
    ''' skipped.
    ''' </summary>
    Private Sub _ControlaDestinoImportacion()
        _RegistraBitacora(TipoIntercambio.CatalogoDestinoImportacion, "//Reproceso anterior//")
        _ReprocesoDestinoImportacion()
        _RegistraBitacora(TipoIntercambio.CatalogoDestinoImportacion, "//Termina reproceso anterior//")
        If Not _Err Then
            _RegistraBitacora(TipoIntercambio.CatalogoDestinoImportacion, "//Inicia la Interfaz//")
            _ValidaZona()
            If Not _Err Then
                _DatosDestinoImportacion()
            Else
                _RegistraBitacora(TipoIntercambio.CatalogoDestinoImportacion, "...... " & _ErrorStr)
            End If
            _RegistraBitacora(TipoIntercambio.CatalogoDestinoImportacion, "//Termina la Interfaz//")
        Else
            _RegistraBitacora(TipoIntercambio.CatalogoDestinoImportacion, "...... " & _ErrorStr)
        End If
    End Sub

    ''' <summary>
    ''' Sends old staging rows to Cuarentena through the CancelaDestinoAntiguo update. The cutoff is
    ''' _FechaHora minus _DiasRegistroAntiguo days; for example, with 30 configured and a run time
    ''' T, the cutoff is T minus 30 days.
    ''' </summary>
    Private Sub _CancelaDestinoImportacionAntiguo()
        Dim DestinoImportacion As New DestinoImportacion_Class
        DestinoImportacion.IDEstadoInterfaz = EstadoInterfaz.Cuarentena
        DestinoImportacion.FechaHora = RestaDiaAFecha(_FechaHora, _DiasRegistroAntiguo)
        DestinoImportacion.Modifica(DestinoImportacion_Class.TipoModificacion.CancelaDestinoAntiguo)
        If Not DestinoImportacion.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = DestinoImportacion.Err
            _ErrorStr = DestinoImportacion.ErrorStr
            _RegistraBitacora(TipoIntercambio.CatalogoDestinoImportacion, "...... " & _ErrorStr)
        End If
        DestinoImportacion = Nothing
    End Sub

    ''' <summary>
    ''' A separate public entry that moves rows in ErrorImportacionExportacion to Cuarentena instead
    ''' of Migrado. The reprocess step therefore does not pick them up. The result is left in _Err
    ''' without being logged.
    ''' </summary>
    Public Sub IniciaInterfazDestinoImportacion()
        Dim DestinoImportacion As New DestinoImportacion_Class
        _InicializaBitacora(TipoIntercambio.CatalogoDestinoImportacion)
        DestinoImportacion.IDEstadoInterfaz = EstadoInterfaz.Cuarentena
        DestinoImportacion.IDEstadoInterfazCondicion = EstadoInterfaz.ErrorImportacionExportacion
        DestinoImportacion.Modifica(DestinoImportacion_Class.TipoModificacion.CondicionEstadoInterfaz)
        If Not DestinoImportacion.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = DestinoImportacion.Err
            _ErrorStr = DestinoImportacion.ErrorStr
        End If
        DestinoImportacion = Nothing
    End Sub

    ''' <summary>
    ''' Main entry for the destination import. The bitacora is initialized and the age limit read
    ''' first, because the cancellation step uses _DiasRegistroAntiguo.
    ''' </summary>
    Public Sub CatalogoDestino()
        Dim ArchivoStr As String

        ArchivoStr = System.Configuration.ConfigurationSettings.AppSettings.GetValues("InterfazConfig").GetValue(0)

        _InicializaBitacora(TipoIntercambio.CatalogoDestinoImportacion)
        _DiasRegistroAntiguo = _ValorConfiguracionInterfaz("RestaDiasRegistroAntiguo", TipoIntercambio.CatalogoDestinoImportacion)

        _RegistraBitacora(TipoIntercambio.CatalogoDestinoImportacion, "//Cancela destino antiguo//")
        _CancelaDestinoImportacionAntiguo()
        _RegistraBitacora(TipoIntercambio.CatalogoDestinoImportacion, "//Termina cancela documento antiguo//")
        ' A failed cancellation is only logged. The import pass still runs, and its reprocess step
        ' overwrites _Err.
        If _Err Then
            _RegistraBitacora(TipoIntercambio.CatalogoDestinoImportacion, "...... Error, no se realizo la cancelacion de destinos antiguos de " & _DiasRegistroAntiguo & " dias del dia de hoy hacia atras")
        End If
        _ControlaDestinoImportacion()
    End Sub

End Class
