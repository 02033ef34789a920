Imports Xunit

' Jobs of document settings and numbering: shipment and appointment document fields,
' sequences and their settings, sequence periods and the location ranges of storage definitions
' and destinations, each from its line in the system menu, through its list and its _ABC page.
' The rows are of warehouse 8800 (company 1) and of ids starting R8, so the seeded sequences and
' settings of warehouse 1 that the other tests read are never touched.
Public Class ConfiguracionDocumentosTests
    Inherits PruebaEnSitio

    Private Const UsuarioR8 As String = "R8USR"

    ' Warehouse 8800 of company 1 and the types its settings name.
    Private Const BodegaR8 As String = "Insert Into Bodega (IDBodega, Nombre, RazonSocial) Values (8800, 'Bodega R8', 'Bodega R8');" &
        " Insert Into BodegaCompania (IDBodega, IDCompania) Values (8800, 1);" &
        " Insert Into TipoEmbarque (IDTipoEmbarque, Nombre) Values (8800, 'Embarque R8');" &
        " Insert Into TipoRecepcion (IDTipoRecepcion, Nombre) Values (8800, 'Recepcion R8');"
    Private Const LimpiaBodegaR8 As String = "Delete From Bodega Where IDBodega = 8800; Delete From BodegaCompania Where IDBodega = 8800;" &
        " Delete From TipoEmbarque Where IDTipoEmbarque = 8800; Delete From TipoRecepcion Where IDTipoRecepcion = 8800;" &
        " Delete From ConfiguracionDocumentoEmbarque Where IDBodega = 8800; Delete From ConfiguracionDocumentoCita Where IDBodega = 8800;"

    ' Runs a test as R8USR on its own rows: Limpia before and after, Alta before.
    Private Shared Sub ConDatos(ByVal Limpia As String, ByVal Alta As String, ByVal Prueba As Action(Of DBNew_Class, Navegador))
        Dim DB As New DBNew_Class
        DB.EjecutaQuery(Limpia)
        DatosPrueba.CreaUsuario(UsuarioR8)
        Try
            DB.EjecutaQuery(Alta)
            Prueba(DB, Navegador.Firmado(UsuarioR8))
        Finally
            DatosPrueba.BorraUsuario(UsuarioR8)
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' Eleven field settings of warehouse 8800 for the document type IDTipo of Tabla (Campo R8C01 to
    ' R8C11, entity Entidad).
    Private Shared Function CamposR8(ByVal Tabla As String, ByVal ColumnaTipo As String, ByVal Entidad As String) As String
        Dim Alta As String = ""
        For i As Integer = 1 To 11
            Alta &= " Insert Into " & Tabla & " (IDBodega, IDCompania, " & ColumnaTipo & ", Entidad, Campo, Visible, Editable, Modificable, ValorDefault, Obligatorio)" &
                " Values (8800, 1, 8800, '" & Entidad & "', 'R8C" & i.ToString("00") & "', 'SI', 'SI', 'SI', NULL, 'NO');"
        Next
        Return Alta
    End Function

    ' A document-field settings page (_ABC in add mode at Pagina): the type IDTipo, the entity
    ' Entidad and its field Campo chosen (the field list and the default's editor follow the
    ' choice), then the default Valor is typed and added.
    Private Shared Sub AltaDeCampo(ByVal N As Navegador, ByVal CampoTipo As String, ByVal Entidad As String, ByVal Campo As String, ByVal Valor As String)
        N.Llena(N.Nombre("txtIDBodega"), "8800").Llena(N.Nombre(CampoTipo), "8800")
        N.Llena(N.Nombre("ddlEntidad"), Entidad).Evento(N.Nombre("ddlEntidad"))
        N.Llena(N.Nombre("ddlCampo"), Campo).Evento(N.Nombre("ddlCampo"))
        Assert.Equal("", N.ErrorServidor)
        N.Llena(N.Nombre("txtCadena"), Valor).Clic(N.Nombre("cmdAceptar"))
        Assert.Equal("", N.ErrorServidor)
    End Sub

    ' A document-field settings list (Lista, "Texto" in the system menu) of table Tabla, whose type
    ' column is ColumnaTipo: searched by warehouse 8800, sorted by field both ways and paged by ten;
    ' the field Campo of entity Entidad is added with the default Valor, then its Visible/default
    ' changed and the setting deleted through the _ABC page.
    Private Sub DocumentoListaAltaCambioYBaja(ByVal Texto As String, ByVal Lista As String, ByVal Tabla As String, ByVal ColumnaTipo As String,
                                               ByVal Entidad As String, ByVal Campo As String, ByVal Valor As String)
        ConDatos(LimpiaBodegaR8, BodegaR8 & CamposR8(Tabla, ColumnaTipo, Entidad),
            Sub(DB, N)
                N.DesdeMenu("men_IndexSistema", Texto)
                Assert.Equal("Catalogos/" & Lista & ".aspx", N.Pagina)
                BuscaOrdenaYPagina(N, "IDBodega", "8800", "Campo", "R8C")

                N.Abre(N.Destino("cmdAlta"))
                AltaDeCampo(N, "txt" & ColumnaTipo, Entidad, Campo, Valor)
                Assert.Contains("Información agregada", N.Html)
                Dim Consulta As String = "Select Concat(Visible, '|', ValorDefault, '|', Obligatorio) From " & Tabla &
                    " Where IDBodega = 8800 And IDCompania = 1 And " & ColumnaTipo & " = 8800 And Entidad = '" & Entidad & "' And Campo = '" & Campo & "'"
                Assert.Equal("SI|" & Valor & "|NO", DB.ObtienePrimerDato(Consulta))

                CambiaYBorra(DB, N, Lista, "Campo", Campo,
                    Lista & "_ABC.aspx?IDBodega=8800&amp;IDCompania=1&amp;" & ColumnaTipo & "=8800&amp;Entidad=" & Entidad & "&amp;Campo=" & Campo, Valor,
                    Consulta, "NO|R8-OTRO|SI", "ddlVisible", "NO", "txtCadena", "R8-OTRO", "ddlObligatorio", "SI")
            End Sub)
    End Sub

    ' From the menu, the shipment document field settings search warehouse 8800, sort by
    ' field both ways and page by ten; a setting is added, edited and deleted through its _ABC page.
    <Fact>
    Public Sub ConfiguracionDoctoEmbarqueListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        DocumentoListaAltaCambioYBaja("Configuración de documentos de embarque", "ConfiguracionDoctoEmbarque", "ConfiguracionDocumentoEmbarque", "IDTipoEmbarque",
            "DetalleEmbarque", "Placas", "R8-PLACA")
    End Sub

    ' A field already set for the warehouse, company and shipment type is refused by the
    ' database and shown; the stored setting stays.
    <Fact>
    Public Sub ConfiguracionDoctoEmbarqueRepetidoNoSeAgrega()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaBodegaR8, BodegaR8 & " Insert Into ConfiguracionDocumentoEmbarque (IDBodega, IDCompania, IDTipoEmbarque, Entidad, Campo, Visible, Editable, Modificable, ValorDefault, Obligatorio)" &
                 " Values (8800, 1, 8800, 'Embarque', 'Observacion', 'SI', 'SI', 'SI', 'R8 Antes', 'NO')",
            Sub(DB, N)
                N.Abre("/LORSANIX/Catalogos/ConfiguracionDoctoEmbarque_ABC.aspx?IDBodega=0&IDCompania=0&IDTipoEmbarque=0&Entidad=0&Campo=0")
                AltaDeCampo(N, "txtIDTipoEmbarque", "Embarque", "Observacion", "R8 Otra")
                Assert.Contains("showErrorScript('Error'", N.Html)
                Assert.DoesNotContain("Información agregada", N.Html)
                Assert.Equal("R8 Antes", DB.ObtienePrimerDato("Select ValorDefault From ConfiguracionDocumentoEmbarque Where IDBodega = 8800 And Campo = 'Observacion'"))
            End Sub)
    End Sub

    ' From the menu, the appointment document field settings search warehouse 8800, sort by
    ' field both ways and page by ten; a setting is added, edited and deleted through its _ABC page.
    <Fact>
    Public Sub ConfiguracionDoctoCitaListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        DocumentoListaAltaCambioYBaja("Configuración de documentos de citas", "ConfiguracionDoctoCita", "ConfiguracionDocumentoCita", "IDTipoRecepcion",
            "Cita", "PlacaTractor", "R8-TRACTOR")
    End Sub

    ' Warehouses 8801 to 8800 + Filas, named R8B01, R8B02, ...
    Private Shared Function BodegasR8(ByVal Filas As Integer) As String
        Dim Alta As String = ""
        For i As Integer = 1 To Filas
            Alta &= " Insert Into Bodega (IDBodega, Nombre, RazonSocial) Values (" & (8800 + i) & ", 'R8B" & i.ToString("00") & "', 'Bodega R8');"
        Next
        Return Alta
    End Function

    ' The sequences of warehouses 8801 to 8800 + Filas of Tabla (of company 1 where Compania) and
    ' prefixes Prefijo & "01", "02", ...
    Private Shared Function SecuenciasR8(ByVal Tabla As String, ByVal Compania As Boolean, ByVal Prefijo As String, ByVal Filas As Integer) As String
        Dim Alta As String = ""
        For i As Integer = 1 To Filas
            Alta &= " Insert Into " & Tabla & " (IDBodega, " & If(Compania, "IDCompania, ", "") & "IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial)" &
                " Values (" & (8800 + i) & ", " & If(Compania, "1, ", "") & "1, " & i & ", '2026-01-01', '" & Prefijo & i.ToString("00") & "', 0);"
        Next
        Return Alta
    End Function
    Private Const LimpiaSecuenciasR8 As String = LimpiaBodegaR8 & " Delete From Bodega Where IDBodega Between 8801 And 8821;" &
        " Delete From SecuenciaLote Where IDBodega Between 8800 And 8821; Delete From SecuenciaDocumentoIngreso Where IDBodega = 8800;" &
        " Delete From SecuenciaEtiquetaMaestra Where IDBodega Between 8800 And 8821;" &
        " Delete From ConfiguracionSecuencia Where IDBodega Between 8800 And 8821; Delete From ConfiguracionSecuenciaB Where IDBodega Between 8800 And 8821;"

    ' A sequence list (Lista.aspx?Entidad=Tabla, "Texto" in the system menu) whose rows are keyed by
    ' the warehouse and Llave (the rest of the row link's query): searched by prefix (Filas rows),
    ' sorted by prefix both ways and paged by Filas - 1 (the page size the list asks for); warehouse 8800's sequence is added, edited (prefix
    ' upper-cased) and deleted through the _ABC page, back to the list each time. Warehouse 1's
    ' sequence is left as it was.
    Private Sub SecuenciaListaAltaCambioYBaja(ByVal Texto As String, ByVal Lista As String, ByVal Tabla As String, ByVal Llave As String, ByVal Prefijo As String, ByVal Filas As Integer)
        ConDatos(LimpiaSecuenciasR8, BodegaR8 & BodegasR8(Filas) & SecuenciasR8(Tabla, Llave <> "", Prefijo, Filas),
            Sub(DB, N)
                Dim Seeded As String = "Select Concat(Prefijo, '|', Secuencia) From " & Tabla & " Where IDBodega = 1"
                Dim Antes As String = DB.ObtienePrimerDato(Seeded)
                Dim Pagina As String = "Catalogos/" & Lista & ".aspx?Entidad=" & Tabla
                N.DesdeMenu("men_IndexSistema", Texto)
                Assert.Equal(Pagina, N.Pagina)
                Assert.Contains(Texto, N.Texto)
                BuscaOrdenaYPagina(N, "Prefijo", Prefijo, "Prefijo", Prefijo, Filas)

                N.Abre(N.Destino("cmdAlta"))
                Assert.Contains("_ABC.aspx?Entidad=" & Tabla & "&IDBodega=0", N.Pagina)
                LlenaYAcepta(N, {"txtIDBodega", "8800", "txtIDPeriodoSecuencia", "1", "txtSecuencia", "0", "txtFechaInicioSecuencia", "01/02/2026",
                    "txtPrefijo", "r8nuevo", "txtValorInicial", "5"})
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Información agregada", N.Html)
                Dim Consulta As String = "Select Concat(Prefijo, '|', Secuencia, '|', ValorInicial, '|', Date_Format(FechaInicioSecuencia, '%Y-%m-%d')) From " & Tabla & " Where IDBodega = 8800"
                Assert.Equal("R8NUEVO|0|5|2026-02-01", DB.ObtienePrimerDato(Consulta))

                Dim Liga As String = Lista & "_ABC.aspx?Entidad=" & Tabla & "&amp;IDBodega=8800" & Llave
                N.Abre("/LORSANIX/" & Pagina)
                N.Busca("IDBodega", "8800")
                SigueLiga(N, Liga)
                Assert.Equal("R8NUEVO", N.Valor("txtPrefijo"))
                LlenaYAcepta(N, {"txtPrefijo", "r8otro", "txtSecuencia", "7"})
                Assert.Equal(Pagina, N.Pagina)
                Assert.Equal("R8OTRO|7|5|2026-02-01", DB.ObtienePrimerDato(Consulta))

                SigueLiga(N, Liga)
                N.Clic(N.Nombre("cmdBorrar"))
                Assert.Equal(Pagina, N.Pagina)
                Assert.Equal("", DB.ObtienePrimerDato(Consulta))
                Assert.Equal(Antes, DB.ObtienePrimerDato(Seeded))
            End Sub)
    End Sub

    ' From the menu, the lot sequences search prefix R8P, sort by prefix both ways and page
    ' by ten; warehouse 8800's lot sequence is added, edited and deleted through Secuencia_ABC.
    <Fact>
    Public Sub SecuenciaListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        SecuenciaListaAltaCambioYBaja("Secuencias de lote", "Secuencia", "SecuenciaLote", "&amp;IDCompania=1", "R8P", 11)
    End Sub

    ' From the menu, the master-label sequences (one a warehouse) search prefix R8E, sort
    ' and page (by twenty: the list asks for the second minimum page size); warehouse 8800's is added, edited and deleted through SecuenciaB_ABC.
    <Fact>
    Public Sub SecuenciaBListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        SecuenciaListaAltaCambioYBaja("Secuencias de etiqueta maestra", "SecuenciaB", "SecuenciaEtiquetaMaestra", "", "R8E", 21)
    End Sub

    ' A start date later than today or not a date is refused with its message, and nothing
    ' is added.
    <Fact>
    Public Sub SecuenciaBFechaInicioInvalidaNoSeAgrega()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaSecuenciasR8, BodegaR8,
            Sub(DB, N)
                N.Abre("/LORSANIX/Catalogos/SecuenciaB_ABC.aspx?Entidad=SecuenciaEtiquetaMaestra&IDBodega=0")
                For Each Caso As String() In {New String() {Date.Today.AddDays(1).ToString("dd/MM/yyyy"), "La fecha de inicio secuencia debe ser menor o igual a la fecha de hoy"},
                                              New String() {"31/02/2026", "El formato de la fecha de inicio secuencia es incorrecto"}}
                    LlenaYAcepta(N, {"txtIDBodega", "8800", "txtIDPeriodoSecuencia", "1", "txtSecuencia", "0", "txtFechaInicioSecuencia", Caso(0),
                        "txtPrefijo", "R8FUTURO", "txtValorInicial", "0"})
                    Assert.Contains(Caso(1), N.Html)
                    Assert.Equal("", DB.ObtienePrimerDato("Select Prefijo From SecuenciaEtiquetaMaestra Where IDBodega = 8800"))
                Next
            End Sub)
    End Sub

    ' A prefix another sequence already uses (of any table) is refused with its message,
    ' both on adding and on changing a sequence; its own unchanged prefix is kept on an edit.
    <Fact>
    Public Sub SecuenciaPrefijoRepetidoNoSeGuarda()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaSecuenciasR8, BodegaR8 & BodegasR8(11) & SecuenciasR8("SecuenciaLote", True, "R8P", 11),
            Sub(DB, N)
                N.Abre("/LORSANIX/Catalogos/Secuencia_ABC.aspx?Entidad=SecuenciaDocumentoIngreso&IDBodega=0&IDCompania=0")
                LlenaYAcepta(N, {"txtIDBodega", "8800", "txtIDPeriodoSecuencia", "1", "txtSecuencia", "0", "txtPrefijo", "R8P03", "txtValorInicial", "0"})
                Assert.Contains("El prefijo ya existe en Secuencia Lote", N.Html)
                Assert.Equal("", DB.ObtienePrimerDato("Select Prefijo From SecuenciaDocumentoIngreso Where IDBodega = 8800"))

                N.Abre("/LORSANIX/Catalogos/Secuencia_ABC.aspx?Entidad=SecuenciaLote&IDBodega=8802&IDCompania=1")
                LlenaYAcepta(N, {"txtPrefijo", "R8P04"})
                Assert.Contains("El prefijo ya existe en Secuencia Lote", N.Html)
                Assert.Equal("R8P02|2", DB.ObtienePrimerDato("Select Concat(Prefijo, '|', Secuencia) From SecuenciaLote Where IDBodega = 8802"))

                LlenaYAcepta(N, {"txtPrefijo", "R8P02", "txtSecuencia", "9"})
                Assert.Equal("Catalogos/Secuencia.aspx?Entidad=SecuenciaLote", N.Pagina)
                Assert.Equal("R8P02|9", DB.ObtienePrimerDato("Select Concat(Prefijo, '|', Secuencia) From SecuenciaLote Where IDBodega = 8802"))
            End Sub)
    End Sub

    ' A sequence-settings list (Lista, "Texto" in the system menu) over eleven rows Fila(8801 ...
    ' 8811) of the warehouses named R8B: searched by warehouse name, sorted by warehouse both ways
    ' and paged by ten; a setting of warehouse 8800 is added with Alta (field id, value, ...) and
    ' Consulta reads Agregado, then it is changed at Liga with Cambios (Consulta reads Cambiado) and
    ' deleted.
    Private Sub ConfiguracionSecuenciaListaAltaCambioYBaja(ByVal Texto As String, ByVal Lista As String, ByVal Fila As Func(Of Integer, String), ByVal Alta As String(),
                                                          ByVal Consulta As String, ByVal Agregado As String, ByVal Liga As String, ByVal Cambiado As String, ByVal Cambios As String())
        Dim Filas As String = BodegaR8 & BodegasR8(11)
        For i As Integer = 8801 To 8811
            Filas &= Fila(i)
        Next
        ConDatos(LimpiaSecuenciasR8, Filas,
            Sub(DB, N)
                N.DesdeMenu("men_IndexSistema", Texto)
                Assert.Equal("Catalogos/" & Lista & ".aspx", N.Pagina)
                BuscaOrdenaYPagina(N, "Bodega", "R8B", "IDBodega", "R8B")

                N.Abre(N.Destino("cmdAlta"))
                LlenaYAcepta(N, Alta)
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Información agregada", N.Html)
                Assert.Equal(Agregado, DB.ObtienePrimerDato(Consulta))

                CambiaYBorra(DB, N, Lista, "IDBodega", "8800", Liga, "Bodega R8", Consulta, Cambiado, Cambios)
            End Sub)
    End Sub

    ' From the menu, the sequence settings search the warehouses named R8B, sort by warehouse
    ' both ways and page by ten; warehouse 8800's lot-sequence setting is added, edited and deleted
    ' through ConfiguracionSecuencia_ABC.
    <Fact>
    Public Sub ConfiguracionSecuenciaListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        ConfiguracionSecuenciaListaAltaCambioYBaja("Configuración de secuencias", "ConfiguracionSecuencia",
            Function(IDBodega) " Insert Into ConfiguracionSecuencia (IDBodega, IDCompania, IDTipoSecuencia, Anio, Mes, Dia, NmonicoBodega, NmonicoCompania) Values (" & IDBodega & ", 1, 4, 'SI', 'SI', 'SI', 'NO', 'NO');",
            {"txtIDBodega", "8800", "ddlTipoSecuencia", "8", "ddlDia", "NO", "ddlNmonicoBodega", "SI"},
            "Select Concat(Anio, Mes, Dia, '|', NmonicoBodega, NmonicoCompania) From ConfiguracionSecuencia Where IDBodega = 8800 And IDCompania = 1 And IDTipoSecuencia = 8", "SISINO|SINO",
            "ConfiguracionSecuencia_ABC.aspx?IDBodega=8800&amp;IDCompania=1&amp;IDTipoSecuencia=8", "SINONO|SISI", {"ddlMes", "NO", "ddlNmonicoCompania", "SI"})
    End Sub

    ' From the menu, the per-warehouse sequence settings search the warehouses named R8B,
    ' sort by warehouse both ways and page by ten; warehouse 8800's master-label sequence setting is
    ' added, edited and deleted through ConfiguracionSecuenciaB_ABC.
    <Fact>
    Public Sub ConfiguracionSecuenciaBListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        ConfiguracionSecuenciaListaAltaCambioYBaja("Configuración de secuencias por bodega", "ConfiguracionSecuenciaB",
            Function(IDBodega) " Insert Into ConfiguracionSecuenciaB (IDBodega, IDTipoSecuenciaB, Anio, Mes, Dia, NmonicoBodega) Values (" & IDBodega & ", 2, 'SI', 'SI', 'SI', 'NO');",
            {"txtIDBodega", "8800", "ddlTipoSecuenciaB", "1", "ddlAnio", "NO", "ddlNmonicoBodega", "SI"},
            "Select Concat(Anio, Mes, Dia, '|', NmonicoBodega) From ConfiguracionSecuenciaB Where IDBodega = 8800 And IDTipoSecuenciaB = 1", "NOSISI|SI",
            "ConfiguracionSecuenciaB_ABC.aspx?IDBodega=8800&amp;IDTipoSecuenciaB=1", "NOSINO|NO", {"ddlDia", "NO", "ddlNmonicoBodega", "NO"})
    End Sub

    ' From the menu, the sequence periods search the periods named R8S, sort by name both
    ' ways and page by ten (their add/edit page is not in the sources).
    <Fact>
    Public Sub PeriodoSecuenciaListaBuscaOrdenaYPagina()
        If EnOtroDominio() Then Return
        Dim Alta As String = ""
        For i As Integer = 1 To 11
            Alta &= " Insert Into PeriodoSecuencia (IDPeriodoSecuencia, IDClasePeriodoSecuencia, Nombre, DiasPeriodo) Values (" & (8800 + i) & ", 6, 'R8S" & i.ToString("00") & "', 365);"
        Next
        ConDatos("Delete From PeriodoSecuencia Where IDPeriodoSecuencia Between 8801 And 8811", Alta,
            Sub(DB, N)
                N.DesdeMenu("men_IndexSistema", "Periodos de secuencia")
                Assert.Equal("Catalogos/PeriodoSecuencia.aspx", N.Pagina)
                BuscaOrdenaYPagina(N, "Nombre", "R8S", "Nombre", "R8S")
                Assert.Contains("Anual", N.Texto)
            End Sub)
    End Sub

    ' Building 1 of warehouse 8800 down to aisle P1 (area 1, sector 1), 21 storage definitions
    ' R8A01 to R8A21 (8801 ...) and 21 destinations R8D01 to R8D21, the rows the ranges join.
    Private Shared Function LayoutR8() As String
        Dim Alta As String = BodegaR8 & " Insert Into Nave (IDBodega, IDNave, Nombre) Values (8800, 1, 'Nave R8'); Insert Into Area (IDBodega, IDNave, IDArea, Nombre) Values (8800, 1, 1, 'Area R8');" &
            " Insert Into Sector (IDBodega, IDNave, IDArea, IDSector, Nombre) Values (8800, 1, 1, 1, 'Sector R8');" &
            " Insert Into Pasillo (IDBodega, IDNave, IDArea, IDSector, IDPasillo, Nombre) Values (8800, 1, 1, 1, 'P1', 'Pasillo R8');"
        For i As Integer = 1 To 21
            Alta &= " Insert Into DefinicionAlmacenaje (IDDefinicionAlmacenaje, IDClaseDefinicionAlmacenaje, Nombre) Values (" & (8800 + i) & ", 1, 'R8A" & i.ToString("00") & "');" &
                " Insert Into Destino (IDDestino, Nombre) Values ('R8D" & i.ToString("00") & "', 'Destino R8 " & i & "');"
        Next
        Return Alta
    End Function
    Private Const LimpiaLayoutR8 As String = LimpiaBodegaR8 & " Delete From Nave Where IDBodega = 8800; Delete From Area Where IDBodega = 8800;" &
        " Delete From Sector Where IDBodega = 8800; Delete From Pasillo Where IDBodega = 8800;" &
        " Delete From DefinicionAlmacenaje Where IDDefinicionAlmacenaje Between 8801 And 8821; Delete From Destino Where IDDestino Like 'R8D%';" &
        " Delete From RangoDefinicionAlmacenaje Where IDBodega = 8800; Delete From RangoDestino Where IDBodega = 8800;"

    ' A range of Tabla (keyed by Columna = Valor) over aisle P1, side 1, X from PosX to PosX + 1, Y 1 to 2.
    Private Shared Function RangoR8(ByVal Tabla As String, ByVal Columna As String, ByVal Valor As String, ByVal PosX As Integer, ByVal Prioridad As Integer) As String
        Return " Insert Into " & Tabla & " (IDBodega, IDCompania, " & Columna & ", IDEstadoCalidad, IDNave, IDArea, IDSector, IDPasillo, IDLado, PosXI, PosXF, PosYI, PosYF, Prioridad)" &
            " Values (8800, 1, " & Valor & ", 'A', 1, 1, 1, 'P1', 1, " & PosX & ", " & (PosX + 1) & ", 1, 2, " & Prioridad & ");"
    End Function

    ' A range list (Lista, "Texto" in the system menu) of Tabla, whose own key is Columna (Valor(i)
    ' its i-th row, Prefijo & "01" ... its text): the list searches warehouse 8800 (Filas rows), sorts
    ' by Columna both ways and pages by Filas - 1; a range of the twentieth key is added with Nuevo through the
    ' _ABC page, edited (priority) through its row link, viewed through its Detalle link (nothing
    ' can be saved or deleted there) and deleted.
    Private Sub RangoListaAltaCambioVistaYBaja(ByVal Texto As String, ByVal Lista As String, ByVal Tabla As String, ByVal Columna As String,
                                               ByVal Valor As Func(Of Integer, String), ByVal Prefijo As String, ByVal Nuevo As String, ByVal Filas As Integer)
        Dim Alta As String = LayoutR8()
        For i As Integer = 1 To Filas
            Alta &= RangoR8(Tabla, Columna, Valor(i), 1, i)
        Next
        ConDatos(LimpiaLayoutR8, Alta,
            Sub(DB, N)
                N.DesdeMenu("men_IndexSistema", Texto)
                Assert.Equal("Catalogos/" & Lista & ".aspx", N.Pagina)
                BuscaOrdenaYPagina(N, "IDBodega", "8800", Columna, Prefijo, Filas)

                N.Abre(N.Destino("cmdAlta"))
                LlenaYAcepta(N, {"txtIDBodega", "8800", "txt" & Columna, Nuevo, "txtIDEstadoCalidad", "q", "txtIDNave", "1", "txtIDArea", "1",
                    "txtIDSector", "1", "txtIDPasillo", "P1", "txtIDLado", "1", "txtPosXi", "3", "txtPosXf", "4", "txtPosYi", "1", "txtPosYf", "5", "txtPrioridad", "7"})
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Información agregada", N.Html)
                Dim Consulta As String = "Select Concat(IDCompania, '|', Prioridad) From " & Tabla & " Where IDBodega = 8800 And " & Columna & " = '" & Nuevo & "' And IDEstadoCalidad = 'Q' And PosXI = 3 And PosYF = 5"
                Assert.Equal("1|7", DB.ObtienePrimerDato(Consulta))

                Dim Liga As String = Lista & "_ABC.aspx?IDBodega=8800&amp;IDCompania=1&amp;" & Columna & "=" & Nuevo &
                    "&amp;IDEstadoCalidad=Q&amp;IDNave=1&amp;IDArea=1&amp;IDSector=1&amp;IDPasillo=P1&amp;IDLado=1&amp;PosXI=3&amp;PosXF=4&amp;PosYI=1&amp;PosYF=5"
                N.Abre("/LORSANIX/Catalogos/" & Lista & ".aspx")
                SigueLiga(N, Liga & "&amp;Detalle=SI")
                Assert.Equal("7", N.Valor("txtPrioridad"))
                Assert.DoesNotContain("id=""cmdAceptar""", N.Html)
                Assert.DoesNotContain("id=""cmdBorrar""", N.Html)

                CambiaYBorra(DB, N, Lista, "IDBodega", "8800", Liga, "Pasillo R8", Consulta, "1|9", "txtPrioridad", "9")
                Assert.Equal(Filas.ToString(), DB.ObtienePrimerDato("Select Count(*) From " & Tabla & " Where IDBodega = 8800"))
            End Sub)
    End Sub

    ' From the menu, the storage-definition ranges search warehouse 8800, sort by definition
    ' both ways and page by ten; a range is added, edited, viewed and deleted through its _ABC page.
    <Fact>
    Public Sub RangoDefinicionAlmacenajeListaAltaCambioVistaYBaja()
        If EnOtroDominio() Then Return
        RangoListaAltaCambioVistaYBaja("Rangos de definición de almacenaje", "RangoDefinicionAlmacenaje", "RangoDefinicionAlmacenaje", "IDDefinicionAlmacenaje",
            Function(i) (8800 + i).ToString(), "R8A", "8811", 11)
    End Sub

    ' From the menu, the destination ranges search warehouse 8800, sort by destination both
    ' ways and page by twenty (the list asks for the second minimum page size); a range is added, edited, viewed and deleted through its _ABC page.
    <Fact>
    Public Sub RangoDestinoListaAltaCambioVistaYBaja()
        If EnOtroDominio() Then Return
        RangoListaAltaCambioVistaYBaja("Rangos por destino", "RangoDestino", "RangoDestino", "IDDestino", Function(i) "'R8D" & i.ToString("00") & "'", "R8D", "R8D11", 21)
    End Sub

End Class
