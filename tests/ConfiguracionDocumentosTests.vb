Imports Xunit

' CFG jobs of document settings and numbering: shipment and appointment document fields,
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
                CatalogosBodegaTests.BuscaOrdenaYPagina(N, "IDBodega", "8800", "Campo", "R8C")

                N.Abre(N.Destino("cmdAlta"))
                AltaDeCampo(N, "txt" & ColumnaTipo, Entidad, Campo, Valor)
                Assert.Contains("Información agregada", N.Html)
                Dim Consulta As String = "Select Concat(Visible, '|', ValorDefault, '|', Obligatorio) From " & Tabla &
                    " Where IDBodega = 8800 And IDCompania = 1 And " & ColumnaTipo & " = 8800 And Entidad = '" & Entidad & "' And Campo = '" & Campo & "'"
                Assert.Equal("SI|" & Valor & "|NO", DB.ObtienePrimerDato(Consulta))

                CatalogosBodegaTests.CambiaYBorra(DB, N, Lista, "Campo", Campo,
                    Lista & "_ABC.aspx?IDBodega=8800&amp;IDCompania=1&amp;" & ColumnaTipo & "=8800&amp;Entidad=" & Entidad & "&amp;Campo=" & Campo, Valor,
                    Consulta, "NO|R8-OTRO|SI", "ddlVisible", "NO", "txtCadena", "R8-OTRO", "ddlObligatorio", "SI")
            End Sub)
    End Sub

    ' CFG-21: from the menu, the shipment document field settings search warehouse 8800, sort by
    ' field both ways and page by ten; a setting is added, edited and deleted through its _ABC page.
    <Fact>
    Public Sub ConfiguracionDoctoEmbarqueListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        DocumentoListaAltaCambioYBaja("Configuración de documentos de embarque", "ConfiguracionDoctoEmbarque", "ConfiguracionDocumentoEmbarque", "IDTipoEmbarque",
            "DetalleEmbarque", "Placas", "R8-PLACA")
    End Sub

    ' CFG-21: a field already set for the warehouse, company and shipment type is refused by the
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

    ' CFG-22: from the menu, the appointment document field settings search warehouse 8800, sort by
    ' field both ways and page by ten; a setting is added, edited and deleted through its _ABC page.
    <Fact>
    Public Sub ConfiguracionDoctoCitaListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        DocumentoListaAltaCambioYBaja("Configuración de documentos de citas", "ConfiguracionDoctoCita", "ConfiguracionDocumentoCita", "IDTipoRecepcion",
            "Cita", "PlacaTractor", "R8-TRACTOR")
    End Sub

End Class
