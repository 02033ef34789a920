Imports System.Text.RegularExpressions
Imports Xunit

' Trabajos de reglas de operación: rangos de ubicación por origen y por tipo de contenedor,
' cambios de estado de calidad, motivos de ajuste, etiquetas, tipos de etiqueta maestra, plantillas
' PDF y transacciones de ingreso y de salida; cada lista desde su línea del menú de sistema, con
' búsqueda, orden y paginación, y sus altas, cambios y bajas por su página _ABC. Datos propios:
' claves "R9..." y números 8900-8999; usuario R9USR.
Public Class ConfiguracionReglasTests
    Inherits PruebaEnSitio

    Private Const UsuarioR9 As String = "R9USR"
    Private Const Menu As String = "men_IndexSistema"

    ' Las filas Fila, con {0} el número 8900 + i, {1} el i de dos cifras y {2} el i, para i de 1 a Cuantas.
    Private Shared Function Filas(ByVal Fila As String, Optional ByVal Cuantas As Integer = 11) As String
        Dim Alta As String = ""
        For i As Integer = 1 To Cuantas
            Alta &= " " & String.Format(Fila, 8900 + i, i.ToString("00"), i)
        Next
        Return Alta
    End Function

    ' Con sus datos (Limpia antes y después, Alta antes), la página _ABC Pagina (en alta) rechaza los
    ' Campos de una fila cuya llave ya existe; Consulta sigue leyendo Guardado.
    Private Shared Sub RepetidoConDatos(ByVal Limpia As String, ByVal Alta As String, ByVal Pagina As String, ByVal Consulta As String, ByVal Guardado As String, ByVal ParamArray Campos As String())
        ConDatos(UsuarioR9, Limpia, Alta, Sub(DB) RepetidoNoSeAgrega(UsuarioR9, DB, Pagina, Consulta, Guardado, Campos))
    End Sub

    ' Bodega 8900 con su nave 8900, área 1, sector 1 y pasillo R9P.
    Private Const BodegaR9 As String = "Insert Into Bodega (IDBodega, Nombre, RazonSocial) Values (8900, 'Bodega R9', 'Bodega R9');" &
        " Insert Into Nave (IDBodega, IDNave, Nombre) Values (8900, 8900, 'Nave R9'); Insert Into Area (IDBodega, IDNave, IDArea, Nombre) Values (8900, 8900, 1, 'Area R9');" &
        " Insert Into Sector (IDBodega, IDNave, IDArea, IDSector, Nombre) Values (8900, 8900, 1, 1, 'Sector R9');" &
        " Insert Into Pasillo (IDBodega, IDNave, IDArea, IDSector, IDPasillo, Nombre) Values (8900, 8900, 1, 1, 'R9P', 'Pasillo R9');"
    Private Const LimpiaBodegaR9 As String = "Delete From Bodega Where IDBodega = 8900; Delete From Nave Where IDBodega = 8900; Delete From Area Where IDBodega = 8900;" &
        " Delete From Sector Where IDBodega = 8900; Delete From Pasillo Where IDBodega = 8900;"

    ' Orígenes R9O01 a R9O11 y R9O20, y un rango de la bodega 8900 (compañía 1) por cada uno de los once primeros.
    Private Shared Function RangosOrigenR9() As String
        Return BodegaR9 & " Insert Into Origen (IDOrigen, Nombre) Values ('R9O20', 'Origen R9 20');" &
            Filas("Insert Into Origen (IDOrigen, Nombre) Values ('R9O{1}', 'Origen R9 {1}');" &
                " Insert Into RangoOrigen (IDBodega, IDCompania, IDOrigen, IDEstadoCalidad, IDNave, IDArea, IDSector, IDPasillo, IDLado, PosXI, PosXF, PosYI, PosYF, Prioridad)" &
                " Values (8900, 1, 'R9O{1}', 'A', 8900, 1, 1, 'R9P', 1, 1, 5, 1, 3, {2});")
    End Function
    Private Const LimpiaRangosOrigenR9 As String = LimpiaBodegaR9 & " Delete From Origen Where IDOrigen Like 'R9O%'; Delete From RangoOrigen Where IDBodega = 8900"

    ' Tipos de contenedor 8901 a 8911 ("R9 TC 01" a "11") y 8920, y un rango de la bodega 8900 por cada uno de los once primeros.
    Private Shared Function RangosTipoContenedorR9() As String
        Return BodegaR9 & " Insert Into TipoContenedor (IDTipoContenedor, Nombre) Values (8920, 'R9 TC 20');" &
            Filas("Insert Into TipoContenedor (IDTipoContenedor, Nombre) Values ({0}, 'R9 TC {1}');" &
                " Insert Into RangoTipoContenedor (IDBodega, IDCompania, IDTipoContenedor, IDNave, IDArea, IDSector, IDPasillo, IDLado, PosXI, PosXF, PosYI, PosYF, Prioridad)" &
                " Values (8900, 1, {0}, 8900, 1, 1, 'R9P', 1, 1, 5, 1, 3, {2});")
    End Function
    Private Const LimpiaRangosTipoContenedorR9 As String = LimpiaBodegaR9 & " Delete From TipoContenedor Where IDTipoContenedor Between 8900 And 8999; Delete From RangoTipoContenedor Where IDBodega = 8900"
    Private Const AltaRangoTipoContenedor As String = "RangoTipoContenedor_ABC.aspx?IDBodega=0&IDCompania=0&IDTipoContenedor=0&IDNave=0&IDArea=0&IDSector=0&IDPasillo=0&IDLado=0&PosXi=0&PosXf=0&PosYi=0&PosYf=0"

    Private Const AltaRangoOrigen As String = "RangoOrigen_ABC.aspx?IDBodega=0&IDCompania=0&IDOrigen=0&IDEstadoCalidad=0&IDNave=0&IDArea=0&IDSector=0&IDPasillo=0&IDLado=0&PosXi=0&PosXf=0&PosYi=0&PosYf=0"

    ' Los campos de un rango de la bodega 8900 en su página _ABC: el campo Llave con Valor, estado de
    ' calidad "a" (donde la página lo pide) y la ubicación, y la prioridad.
    Private Shared Function CamposRango(ByVal Llave As String, ByVal Valor As String, ByVal Prioridad As String) As String()
        Return {"txtIDBodega", "8900", Llave, Valor, "txtIDEstadoCalidad", "a", "txtIDNave", "8900", "txtIDArea", "1", "txtIDSector", "1",
            "txtIDPasillo", "R9P", "txtIDLado", "1", "txtPosXi", "1", "txtPosXf", "5", "txtPosYi", "1", "txtPosYf", "3", "txtPrioridad", Prioridad}
    End Function

    ' Desde el menú de sistema, la lista de rangos por origen busca la bodega 8900, ordena por
    ' origen en ambos sentidos y pagina de diez; un rango se agrega por RangoOrigen_ABC (estado de
    ' calidad en mayúsculas), se consulta por su liga Detalle (sin Aceptar ni Borrar), se cambia su
    ' prioridad y se borra.
    <Fact>
    Public Sub RangosOrigenListaAltaConsultaCambioYBaja()
        If EnOtroDominio() Then Return
        RangosListaAltaConsultaCambioYBaja(LimpiaRangosOrigenR9, RangosOrigenR9(), "Rangos de ubicación por origen", "RangoOrigen", "IDOrigen", "R9O",
            AltaRangoOrigen, CamposRango("txtIDOrigen", "R9O20", "7"), "Select Concat(IDEstadoCalidad, '|', Prioridad) From RangoOrigen Where IDBodega = 8900 And IDOrigen = 'R9O20'", "A|",
            "IDOrigen=R9O20&amp;IDEstadoCalidad=A", "R9O20", "Origen R9 20")
    End Sub

    ' La lista de rangos por tipo de contenedor, de la misma forma, por el tipo de contenedor.
    <Fact>
    Public Sub RangosTipoContenedorListaAltaConsultaCambioYBaja()
        If EnOtroDominio() Then Return
        RangosListaAltaConsultaCambioYBaja(LimpiaRangosTipoContenedorR9, RangosTipoContenedorR9(), "Rangos de ubicación por tipo de contenedor", "RangoTipoContenedor",
            "IDTipoContenedor", "R9 TC ", AltaRangoTipoContenedor, CamposRango("txtIDTipoContenedor", "8920", "7"),
            "Select Prioridad From RangoTipoContenedor Where IDBodega = 8900 And IDTipoContenedor = 8920", "", "IDTipoContenedor=8920", "8920", "R9 TC 20")
    End Sub

    ' Un rango que empieza en la posición 0 se abre por su liga en modo de cambio, con su
    ' prioridad, y el cambio de prioridad se guarda.
    <Fact>
    Public Sub RangoTipoContenedorEnPosicionCeroSeCambia()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioR9, LimpiaRangosTipoContenedorR9, BodegaR9 & " Insert Into TipoContenedor (IDTipoContenedor, Nombre) Values (8920, 'R9 TC 20');" &
            " Insert Into RangoTipoContenedor (IDBodega, IDCompania, IDTipoContenedor, IDNave, IDArea, IDSector, IDPasillo, IDLado, PosXI, PosXF, PosYI, PosYF, Prioridad)" &
            " Values (8900, 1, 8920, 8900, 1, 1, 'R9P', 1, 0, 5, 1, 3, 4);",
            Sub(DB)
                Dim N As Navegador = DesdeElMenu(UsuarioR9, "Rangos de ubicación por tipo de contenedor", "RangoTipoContenedor", Menu)
                Busca(N, "IDTipoContenedor", "8920")
                SigueLiga(N, "RangoTipoContenedor_ABC.aspx?IDBodega=8900&amp;IDCompania=1&amp;IDTipoContenedor=8920&amp;IDNave=8900&amp;IDArea=1&amp;IDSector=1&amp;IDPasillo=R9P&amp;IDLado=1&amp;PosXi=0&amp;PosXf=5&amp;PosYi=1&amp;PosYf=3")
                Assert.Equal("4", N.Valor("txtPrioridad"))
                LlenaYAcepta(N, {"txtPrioridad", "9"})
                Assert.Equal("9", DB.ObtienePrimerDato("Select Prioridad From RangoTipoContenedor Where IDBodega = 8900 And IDTipoContenedor = 8920"))
            End Sub)
    End Sub

    ' Desde el menú de sistema, la lista Lista de rangos de la bodega 8900 (Alta sus once rangos)
    ' busca la bodega, ordena por Columna (nombres Prefijo 01 a 11) en ambos sentidos y pagina de
    ' diez; se agrega por su _ABC (AltaUrl) el rango de Campos con prioridad 7, que Consulta lee como
    ' Guardado & "7"; se abre por su liga Detalle (Llave, buscada por Columna = Valor), que muestra
    ' Muestra sin Aceptar ni Borrar, se cambia su prioridad a 9 y se borra.
    Private Shared Sub RangosListaAltaConsultaCambioYBaja(ByVal Limpia As String, ByVal Alta As String, ByVal Texto As String, ByVal Lista As String,
                                                          ByVal Columna As String, ByVal Prefijo As String, ByVal AltaUrl As String, ByVal Campos As String(),
                                                          ByVal Consulta As String, ByVal Guardado As String, ByVal Llave As String, ByVal Valor As String, ByVal Muestra As String)
        ConDatos(UsuarioR9, Limpia, Alta,
            Sub(DB)
                Dim N As Navegador = DesdeElMenu(UsuarioR9, Texto, Lista, Menu)
                BuscaOrdenaYPagina(N, "IDBodega", "8900", Columna, Prefijo)

                AltaDesdeLista(N, AltaUrl, Campos)
                Assert.Equal(Guardado & "7", DB.ObtienePrimerDato(Consulta))

                Dim Liga As String = Lista & "_ABC.aspx?IDBodega=8900&amp;IDCompania=1&amp;" & Llave & "&amp;IDNave=8900&amp;IDArea=1&amp;IDSector=1&amp;IDPasillo=R9P&amp;IDLado=1&amp;PosXi=1&amp;PosXf=5&amp;PosYi=1&amp;PosYf=3"
                N.Abre("/LORSANIX/Catalogos/" & Lista & ".aspx")
                Busca(N, Columna, Valor)
                SigueLiga(N, Liga & "&amp;Detalle=SI")
                Assert.Contains(Muestra, N.Html)
                Assert.DoesNotContain("id=""cmdAceptar""", N.Html)
                Assert.DoesNotContain("id=""cmdBorrar""", N.Html)

                CambiaYBorra(DB, N, Lista, Columna, Valor, Liga, "Pasillo R9", Consulta, Guardado & "9", "txtPrioridad", "9")
            End Sub)
    End Sub

    ' Un rango con la misma llave que otro lo rechaza la base de datos y la página lo muestra.
    <Fact>
    Public Sub RangoOrigenRepetidoNoSeAgrega()
        If EnOtroDominio() Then Return
        RepetidoConDatos(LimpiaRangosOrigenR9, RangosOrigenR9(), AltaRangoOrigen,
                    "Select Prioridad From RangoOrigen Where IDBodega = 8900 And IDOrigen = 'R9O03'", "3", CamposRango("txtIDOrigen", "R9O03", "8"))
    End Sub

    ' Cambios de calidad de la bodega 8900 (compañía 1): de A a Q y de A a S.
    Private Const CambiosCalidadR9 As String = BodegaR9 & " Insert Into CambiosCalidad (IDEstadoCalidadOrigen, IDEstadoCalidadDestino, IDBodega, IDCompania, TipoMovimiento)" &
        " Values ('A', 'Q', 8900, 1, 'R9 TM 1'), ('A', 'S', 8900, 1, 'R9 TM 2')"
    Private Const LimpiaCambiosCalidadR9 As String = LimpiaBodegaR9 & " Delete From CambiosCalidad Where IDBodega = 8900"
    Private Const LigaCambioCalidad As String = "CambioCalidad_ABC.aspx?IDBodega=8900&amp;IDEstadoCalidadOrigen="
    Private Const AltaCambioCalidad As String = "/LORSANIX/Catalogos/CambioCalidad_ABC.aspx?IDBodega=0&IDEstadoCalidadOrigen=0&IDEstadoCalidadDestino=0"

    ' Desde el menú de sistema, la lista de cambios de calidad muestra los de la bodega 8900 y
    ' ordena por tipo de movimiento en ambos sentidos; un cambio de Q a A se agrega por
    ' CambioCalidad_ABC, se cambia a destino S y se borra, volviendo cada vez a la lista.
    <Fact>
    Public Sub CambiosCalidadListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioR9, LimpiaCambiosCalidadR9, CambiosCalidadR9,
            Sub(DB)
                Dim N As Navegador = DesdeElMenu(UsuarioR9, "Cambios de estado de calidad", "CambioCalidad", Menu)
                Assert.Contains("Bodega R9", N.Texto)
                ClicEnGrid(N, "TipoMovimiento")
                Assert.True(N.Texto.IndexOf("R9 TM 2") < N.Texto.IndexOf("R9 TM 1"), N.Texto)
                ClicEnGrid(N, "TipoMovimiento")
                Assert.True(N.Texto.IndexOf("R9 TM 1") < N.Texto.IndexOf("R9 TM 2"), N.Texto)

                SigueBoton(N, "cmdControlCalidad")
                LlenaYAcepta(N, {"txtIDBodega", "8900", "txtIDEstadoCalidadOrigen", "Q", "txtIDEstadoCalidadDestino", "A", "txtTipoMovimiento", "R9 TM 3"})
                Assert.Equal("Catalogos/CambioCalidad.aspx", N.Pagina)
                Dim Consulta As String = "Select Concat(IDEstadoCalidadDestino, '|', TipoMovimiento) From CambiosCalidad Where IDBodega = 8900 And IDEstadoCalidadOrigen = 'Q'"
                Assert.Equal("A|R9 TM 3", DB.ObtienePrimerDato(Consulta))

                SigueLiga(N, LigaCambioCalidad & "Q&amp;IDEstadoCalidadDestino=A")
                Assert.Equal("R9 TM 3", N.Valor("txtTipoMovimiento"))
                LlenaYAcepta(N, {"txtIDEstadoCalidadDestino", "S", "txtTipoMovimiento", "R9 TM 4"})
                Assert.Equal("Catalogos/CambioCalidad.aspx", N.Pagina)
                Assert.Equal("S|R9 TM 4", DB.ObtienePrimerDato(Consulta))

                SigueLiga(N, LigaCambioCalidad & "Q&amp;IDEstadoCalidadDestino=S")
                N.Clic(N.Nombre("cmdBorrar"))
                Assert.Equal("Catalogos/CambioCalidad.aspx", N.Pagina)
                Assert.Equal("", DB.ObtienePrimerDato(Consulta))
            End Sub)
    End Sub

    ' Un cambio que la bodega ya tiene no se agrega, ni otro se cambia a él: la página dice
    ' "El registro ya existe" y no vuelve a la lista.
    <Fact>
    Public Sub CambioCalidadRepetidoNoSeAgregaNiSeCambia()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioR9, LimpiaCambiosCalidadR9, CambiosCalidadR9,
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(UsuarioR9)
                N.Abre(AltaCambioCalidad)
                LlenaYAcepta(N, {"txtIDBodega", "8900", "txtIDEstadoCalidadOrigen", "A", "txtIDEstadoCalidadDestino", "Q", "txtTipoMovimiento", "R9 TM 9"})
                Assert.Contains("El registro ya existe", N.Html)
                Assert.StartsWith("Catalogos/CambioCalidad_ABC.aspx", N.Pagina)

                N.Abre("/LORSANIX/Catalogos/" & Web.HttpUtility.HtmlDecode(LigaCambioCalidad) & "A&IDEstadoCalidadDestino=Q")
                LlenaYAcepta(N, {"txtIDEstadoCalidadDestino", "S", "txtTipoMovimiento", "R9 TM 9"})
                Assert.Contains("El registro ya existe", N.Html)
                Assert.StartsWith("Catalogos/CambioCalidad_ABC.aspx", N.Pagina)
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From CambiosCalidad Where IDBodega = 8900 And TipoMovimiento = 'R9 TM 9'"))
                Assert.Equal("R9 TM 1", DB.ObtienePrimerDato("Select TipoMovimiento From CambiosCalidad Where IDBodega = 8900 And IDEstadoCalidadDestino = 'Q'"))
            End Sub)
    End Sub

    ' Un cambio de la bodega 8900 al que sólo se le cambia el tipo de movimiento, con el mismo
    ' destino, se guarda y vuelve a la lista.
    <Fact>
    Public Sub CambioCalidadConElMismoDestinoCambiaTipoMovimiento()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioR9, LimpiaCambiosCalidadR9, CambiosCalidadR9,
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(UsuarioR9)
                N.Abre("/LORSANIX/Catalogos/" & Web.HttpUtility.HtmlDecode(LigaCambioCalidad) & "A&IDEstadoCalidadDestino=Q")
                LlenaYAcepta(N, {"txtTipoMovimiento", "R9 TM 7"})
                Assert.DoesNotContain("El registro ya existe", N.Html)
                Assert.Equal("Catalogos/CambioCalidad.aspx", N.Pagina)
                Assert.Equal("R9 TM 7", DB.ObtienePrimerDato("Select TipoMovimiento From CambiosCalidad Where IDBodega = 8900 And IDEstadoCalidadOrigen = 'A' And IDEstadoCalidadDestino = 'Q'"))
            End Sub)
    End Sub

    ' Un cambio de la bodega 8900 cuyo estado de origen es "A<1>" se abre por su liga: la página no
    ' lo muestra como marca, y cambiarlo de destino lo guarda con ese mismo origen.
    <Fact>
    Public Sub CambioCalidadConSignosSeMuestraYSeCambia()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioR9, LimpiaCambiosCalidadR9, BodegaR9 & " Insert Into CambiosCalidad (IDEstadoCalidadOrigen, IDEstadoCalidadDestino, IDBodega, IDCompania, TipoMovimiento)" &
                 " Values ('A<1>', 'Q', 8900, 1, 'R9 TM 1')",
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(UsuarioR9)
                N.Abre("/LORSANIX/Catalogos/CambioCalidad_ABC.aspx?IDBodega=8900&IDEstadoCalidadOrigen=A%3C1%3E&IDEstadoCalidadDestino=Q")
                Assert.Equal("", N.ErrorServidor)
                Assert.DoesNotContain("A<1>", N.Html)
                LlenaYAcepta(N, {"txtIDEstadoCalidadDestino", "S", "txtTipoMovimiento", "R9 TM 5"})
                Assert.Equal("Catalogos/CambioCalidad.aspx", N.Pagina)
                Assert.Equal("S|R9 TM 5", DB.ObtienePrimerDato("Select Concat(IDEstadoCalidadDestino, '|', TipoMovimiento) From CambiosCalidad Where IDBodega = 8900 And IDEstadoCalidadOrigen = 'A<1>'"))
            End Sub)
    End Sub

    ' Motivos de ajuste 8901 a 8911 ("R9 MA 01" a "11") de la clase 1.
    Private Shared Function MotivosAjusteR9() As String
        Return Filas("Insert Into MotivoAjuste (IDMotivoAjuste, IDClaseMotivoAjuste, Nombre) Values ({0}, 1, 'R9 MA {1}');")
    End Function
    Private Const LimpiaMotivosAjusteR9 As String = "Delete From MotivoAjuste Where IDMotivoAjuste Between 8900 And 8999"

    ' Desde el menú de sistema, la lista de motivos de ajuste busca por nombre, ordena por
    ' nombre en ambos sentidos y pagina de diez; un motivo se agrega por MotivoAjuste_ABC (que luego
    ' propone el número siguiente), se cambia de nombre y se borra.
    <Fact>
    Public Sub MotivosAjusteListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioR9, LimpiaMotivosAjusteR9, MotivosAjusteR9(),
            Sub(DB)
                Dim N As Navegador = DesdeElMenu(UsuarioR9, "Motivos de ajuste", "MotivoAjuste", Menu)
                BuscaOrdenaYPagina(N, "Nombre", "R9 MA", "Nombre", "R9 MA ")

                AltaDesdeLista(N, "MotivoAjuste_ABC.aspx?IDMotivoAjuste=0", "txtID", "8920", "ddlClase", "2", "txtNombre", "R9 MA Nuevo")
                Assert.Equal((CLng(DB.ObtienePrimerDato("Select Max(IDMotivoAjuste) From MotivoAjuste")) + 1).ToString(), N.Valor("txtID"))
                Dim Consulta As String = "Select Concat(IDClaseMotivoAjuste, '|', Nombre) From MotivoAjuste Where IDMotivoAjuste = 8920"
                Assert.Equal("2|R9 MA Nuevo", DB.ObtienePrimerDato(Consulta))

                CambiaYBorra(DB, N, "MotivoAjuste", "IDMotivoAjuste", "8920", "MotivoAjuste_ABC.aspx?IDMotivoAjuste=8920&amp;IDClaseMotivoAjuste=2", "R9 MA Nuevo", Consulta, "2|R9 MA Cambiado",
                    "txtNombre", "R9 MA Cambiado")
            End Sub)
    End Sub

    ' Un motivo con el número y la clase de otro lo rechaza la base de datos y la página lo muestra.
    <Fact>
    Public Sub MotivoAjusteRepetidoNoSeAgrega()
        If EnOtroDominio() Then Return
        RepetidoConDatos(LimpiaMotivosAjusteR9, MotivosAjusteR9(), "MotivoAjuste_ABC.aspx?IDMotivoAjuste=0", "Select Nombre From MotivoAjuste Where IDMotivoAjuste = 8903", "R9 MA 03",
                    "txtID", "8903", "ddlClase", "1", "txtNombre", "R9 MA Otro")
    End Sub

    ' Etiquetas 8901 a 8911 ("R9 ET 01" a "11") de tipo 1 y extensión R9X.
    Private Shared Function EtiquetasR9() As String
        Return Filas("Insert Into Etiqueta (IDEtiqueta, Nombre, IDTipoEtiqueta, Extension, LineasDetalle) Values ({0}, 'R9 ET {1}', 1, 'R9X', 2);")
    End Function
    Private Const LimpiaEtiquetasR9 As String = "Delete From Etiqueta Where IDEtiqueta Between 8900 And 8999"

    ' Desde el menú de sistema, la lista de etiquetas (Etiqueta.aspx) ordena todas por nombre,
    ' busca por extensión y por nombre, ordena por nombre en ambos sentidos y pagina de diez; una
    ' etiqueta se agrega por Etiqueta_ABC (que luego propone el número siguiente), se cambia y se borra.
    <Fact>
    Public Sub EtiquetasListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioR9, LimpiaEtiquetasR9, EtiquetasR9(),
            Sub(DB)
                Dim N As Navegador = DesdeElMenu(UsuarioR9, "Etiquetas", "Etiqueta", Menu)
                ClicEnGrid(N, "Nombre")
                Assert.DoesNotContain("showErrorScript", N.Html)
                Assert.Contains("R9 ET 01", N.Texto)
                Busca(N, "Extension", "R9X")
                Assert.Contains("Registros: 11", N.Texto)
                ' The search keeps the ascending sort by name, so one more click sorts it descending.
                BuscaOrdenaYPagina(N, "Nombre", "R9 ET", "Nombre", "R9 ET ", Clics:=1)

                AltaDesdeLista(N, "Etiqueta_ABC.aspx?IDEtiqueta=0", "txtID", "8920", "txtNombre", "R9 ET Nuevo", "txtIDTipoEtiqueta", "2", "txtExtension", "zpl", "txtLineasDetalle", "3")
                Assert.Equal((CLng(DB.ObtienePrimerDato("Select Max(IDEtiqueta) From Etiqueta")) + 1).ToString(), N.Valor("txtID"))
                Dim Consulta As String = "Select Concat(Nombre, '|', IDTipoEtiqueta, '|', Extension, '|', LineasDetalle) From Etiqueta Where IDEtiqueta = 8920"
                Assert.Equal("R9 ET Nuevo|2|zpl|3", DB.ObtienePrimerDato(Consulta))

                CambiaYBorra(DB, N, "Etiqueta", "IDEtiqueta", "8920", "Etiqueta_ABC.aspx?IDEtiqueta=8920", "R9 ET Nuevo", Consulta, "R9 ET Cambiada|2|zpl|5",
                    "txtNombre", "R9 ET Cambiada", "txtLineasDetalle", "5")
            End Sub)
    End Sub

    ' Una etiqueta con el número de otra la rechaza la base de datos y la página lo muestra.
    <Fact>
    Public Sub EtiquetaRepetidaNoSeAgrega()
        If EnOtroDominio() Then Return
        RepetidoConDatos(LimpiaEtiquetasR9, EtiquetasR9(), "Etiqueta_ABC.aspx?IDEtiqueta=0", "Select Nombre From Etiqueta Where IDEtiqueta = 8903", "R9 ET 03",
                    "txtID", "8903", "txtNombre", "R9 ET Otra", "txtIDTipoEtiqueta", "1", "txtExtension", "zpl", "txtLineasDetalle", "1")
    End Sub

    ' Tipos de etiqueta maestra 8901 a 8921 ("R9 TEM 01" a "21"), con peso 10 (la lista pagina de veinte).
    Private Shared Function TiposEtiquetaMaestraR9() As String
        Return Filas("Insert Into TipoEtiquetaMaestra (IDTipoEtiquetaMaestra, Nombre, Peso) Values ({0}, 'R9 TEM {1}', 10);", 21)
    End Function
    Private Const LimpiaTiposEtiquetaMaestraR9 As String = "Delete From TipoEtiquetaMaestra Where IDTipoEtiquetaMaestra Between 8900 And 8999"

    ' Desde el menú de sistema, la lista de tipos de etiqueta maestra busca por nombre, ordena
    ' por nombre (no por número) en ambos sentidos y pagina de veinte; un tipo se agrega por
    ' TipoEtiquetaMaestra_ABC, se cambia y se borra.
    <Fact>
    Public Sub TiposEtiquetaMaestraListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioR9, LimpiaTiposEtiquetaMaestraR9, TiposEtiquetaMaestraR9(),
            Sub(DB)
                Dim N As Navegador = DesdeElMenu(UsuarioR9, "Tipos de etiqueta maestra", "TipoEtiquetaMaestra", Menu)
                BuscaOrdenaYPagina(N, "Nombre", "R9 TEM", "Nombre", "R9 TEM ", 21)
                ' El tipo 8950, "R9 TEM 00", va primero por nombre y último por número: en la
                ' página 2 por nombre quedan los tipos 20 y 21.
                ' Paginación de nuevo: la lista sigue en su página 2.
                N.Llena(N.Nombre("chkPaginacion"), "on").Evento(N.Nombre("chkPaginacion"))
                DB.EjecutaQuery("Insert Into TipoEtiquetaMaestra (IDTipoEtiquetaMaestra, Nombre) Values (8950, 'R9 TEM 00')")
                ClicEnGrid(N, "Nombre")
                Assert.Contains("R9 TEM 20", N.Texto)
                Assert.DoesNotContain("R9 TEM 00", N.Texto)

                SigueBoton(N, "cmdAlta")
                Assert.Equal("Catalogos/TipoEtiquetaMaestra_ABC.aspx?IDTipoEtiquetaMaestra=0", N.Pagina)
                LlenaYAcepta(N, {"txtID", "8930", "txtNombre", "R9 TEM Nuevo", "txtPeso", "12", "txtLargo", "3"})
                Assert.Contains("Informacion agregada", N.Html)
                Dim Consulta As String = "Select Concat(Nombre, '|', Peso, '|', Largo, '|', Coalesce(Alto, 0)) From TipoEtiquetaMaestra Where IDTipoEtiquetaMaestra = 8930"
                Assert.Equal("R9 TEM Nuevo|12|3|0", DB.ObtienePrimerDato(Consulta))

                CambiaYBorra(DB, N, "TipoEtiquetaMaestra", "IDTipoEtiquetaMaestra", "8930", "TipoEtiquetaMaestra_ABC.aspx?IDTipoEtiquetaMaestra=8930", "R9 TEM Nuevo", Consulta,
                    "R9 TEM Cambiado|12|3|4", "txtNombre", "R9 TEM Cambiado", "txtAlto", "4")
            End Sub)
    End Sub

    ' Un tipo con el número de otro lo rechaza la base de datos y la página lo muestra.
    <Fact>
    Public Sub TipoEtiquetaMaestraRepetidoNoSeAgrega()
        If EnOtroDominio() Then Return
        RepetidoConDatos(LimpiaTiposEtiquetaMaestraR9, TiposEtiquetaMaestraR9(), "TipoEtiquetaMaestra_ABC.aspx?IDTipoEtiquetaMaestra=0", "Select Nombre From TipoEtiquetaMaestra Where IDTipoEtiquetaMaestra = 8903", "R9 TEM 03",
                    "txtID", "8903", "txtNombre", "R9 TEM Otro")
    End Sub

    ' El tipo de ingreso o de salida (Tipo: "Ingreso" o "Salida") 8900 con los tipos de transacción
    ' 8901 a 8911 ("R9 TT 01" a "11") ligados, y el tipo de transacción 8920 ("R9 TT 20") libre.
    Private Shared Function TransaccionesR9(ByVal Tipo As String) As String
        Return " Insert Into Tipo" & Tipo & " (IDTipo" & Tipo & ", Nombre) Values (8900, 'R9 Tipo " & Tipo & "');" &
            " Insert Into TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) Values (8920, 1, 'R9 TT 20');" &
            Filas("Insert Into TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) Values ({0}, 1, 'R9 TT {1}'); Insert Into " & Tipo & "Transaccion (IDTipo" & Tipo & ", IDTipoTransaccion) Values (8900, {0});")
    End Function
    Private Shared Function LimpiaTransaccionesR9(ByVal Tipo As String) As String
        Return "Delete From Tipo" & Tipo & " Where IDTipo" & Tipo & " = 8900; Delete From TipoTransaccion Where IDTipoTransaccion Between 8900 And 8999;" &
            " Delete From " & Tipo & "Transaccion Where IDTipo" & Tipo & " = 8900"
    End Function

    ' Desde el menú de sistema, la lista de transacciones de ingreso busca el tipo de ingreso
    ' 8900, ordena por el nombre de la transacción en ambos sentidos y pagina de diez; una transacción
    ' se liga al tipo por IngresoTransaccion_ABC, que la muestra después con Aceptar deshabilitado, y
    ' se desliga con Borrar.
    <Fact>
    Public Sub TransaccionesIngresoListaAltaYBaja()
        If EnOtroDominio() Then Return
        TransaccionesListaAltaYBaja("Ingreso", "Transacciones de ingreso")
    End Sub

    ' La lista de transacciones de salida, de la misma forma, por el tipo de salida 8900.
    <Fact>
    Public Sub TransaccionesSalidaListaAltaYBaja()
        If EnOtroDominio() Then Return
        TransaccionesListaAltaYBaja("Salida", "Transacciones de salida")
    End Sub

    Private Shared Sub TransaccionesListaAltaYBaja(ByVal Tipo As String, ByVal Texto As String)
        ConDatos(UsuarioR9, LimpiaTransaccionesR9(Tipo), TransaccionesR9(Tipo),
            Sub(DB)
                Dim N As Navegador = DesdeElMenu(UsuarioR9, Texto, Tipo & "Transaccion", Menu)
                BuscaOrdenaYPagina(N, "IDTipo" & Tipo, "8900", "NombreTipoTransaccion", "R9 TT ")

                AltaDesdeLista(N, Tipo & "Transaccion_ABC.aspx?IDTipo" & Tipo & "=0&IDTipoTransaccion=0", "txtIDTipo" & Tipo, "8900", "txtIDTipoTransaccion", "8920")
                Dim Liga As String = "Select Count(*) From " & Tipo & "Transaccion Where IDTipo" & Tipo & " = 8900 And IDTipoTransaccion = 8920"
                Assert.Equal("1", DB.ObtienePrimerDato(Liga))

                N.Abre("/LORSANIX/Catalogos/" & Tipo & "Transaccion.aspx")
                BorraLiga(DB, N, Tipo & "Transaccion", "IDTipoTransaccion", "8920", Tipo & "Transaccion_ABC.aspx?IDTipo" & Tipo & "=8900&amp;IDTipoTransaccion=8920", "R9 TT 20",
                    "Select IDTipoTransaccion From " & Tipo & "Transaccion Where IDTipo" & Tipo & " = 8900 And IDTipoTransaccion = 8920")
            End Sub)
    End Sub

    ' Una transacción ya ligada al tipo de ingreso la rechaza la base de datos y la página lo muestra.
    <Fact>
    Public Sub TransaccionIngresoRepetidaNoSeLiga()
        If EnOtroDominio() Then Return
        TransaccionRepetidaNoSeLiga("Ingreso")
    End Sub

    ' Lo mismo con el tipo de salida.
    <Fact>
    Public Sub TransaccionSalidaRepetidaNoSeLiga()
        If EnOtroDominio() Then Return
        TransaccionRepetidaNoSeLiga("Salida")
    End Sub

    Private Shared Sub TransaccionRepetidaNoSeLiga(ByVal Tipo As String)
        RepetidoConDatos(LimpiaTransaccionesR9(Tipo), TransaccionesR9(Tipo), Tipo & "Transaccion_ABC.aspx?IDTipo" & Tipo & "=0&IDTipoTransaccion=0",
                    "Select Count(*) From " & Tipo & "Transaccion Where IDTipo" & Tipo & " = 8900", "11", "txtIDTipo" & Tipo, "8900", "txtIDTipoTransaccion", "8903")
    End Sub

    ' Plantillas PDF 8901 a 8911 ("R9 PDF 01" a "11") del tipo 2, de cinco líneas de detalle.
    Private Shared Function PlantillasPDFR9() As String
        Return Filas("Insert Into PDF (IDPDF, IDTipoPDF, Nombre, LineasDetalle) Values ({0}, 2, 'R9 PDF {1}', 5);")
    End Function
    Private Const LimpiaPlantillasPDFR9 As String = "Delete From PDF Where IDPDF Between 8900 And 8999; Delete From DetallePDF Where IDPDF Between 8900 And 8999"

    ' Desde el menú de sistema, la lista de plantillas PDF busca por nombre, ordena por nombre
    ' en ambos sentidos y pagina de diez; una plantilla se agrega por PDF_ABC con la consulta que arma
    ' de los campos de ingreso elegidos (y muestra los de salida al cambiar de documento); sus líneas
    ' se agregan, cambian y borran en DetallePDF; PDF_CamposIngreso y PDF_CamposSalida arman sus
    ' consultas; la plantilla se cambia y se borra.
    <Fact>
    Public Sub PlantillasPDFListaAltaDetalleCambioYBaja()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioR9, LimpiaPlantillasPDFR9, PlantillasPDFR9(),
            Sub(DB)
                Dim N As Navegador = DesdeElMenu(UsuarioR9, "Plantillas PDF", "PDFCab", Menu)
                BuscaOrdenaYPagina(N, "Nombre", "R9 PDF", "Nombre", "R9 PDF ")

                SigueBoton(N, "cmdAlta")
                Assert.Equal("Catalogos/PDF_ABC.aspx?IDPDF=0", N.Pagina)
                N.Llena(N.Nombre("ddlDocumento"), "1").Evento(N.Nombre("ddlDocumento"))
                Assert.Contains("chkIDDS", N.Html)
                Assert.DoesNotContain("chkIDDI", N.Html)
                N.Llena(N.Nombre("ddlDocumento"), "0").Evento(N.Nombre("ddlDocumento"))
                N.Llena(N.Nombre("txtIDPDF"), "8920").Llena(N.Nombre("txtNombre"), "R9 PDF Nuevo").Llena(N.Nombre("txtIDTipoPDF"), "2").Llena(N.Nombre("txtLineasDetalle"), "4")
                N.Llena(N.Nombre("chkIDDI"), "on").Llena(N.Nombre("chknombodega"), "on").Clic(N.Nombre("cmdArmar"))
                Assert.Equal("SELECT DI.IDDocumentoIngreso,B.Nombre as NombreBodega FROM DocumentoIngreso DI Left Join Bodega B on DI.IDBodega=B.IDBodega WHERE DI.IDDocumentoIngreso='#Documento#' GROUP BY DI.IDDocumentoIngreso,B.Nombre",
                    ConsultaArmada(N))
                N.Clic(N.Nombre("cmdAceptar"))
                Assert.Contains("Información agregada", N.Html)
                Dim Consulta As String = "Select Concat(Nombre, '|', LineasDetalle, '|', IDTipoPDF) From PDF Where IDPDF = 8920"
                Assert.Equal("R9 PDF Nuevo|4|2", DB.ObtienePrimerDato(Consulta))
                Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From PDF Where IDPDF = 8920 And Consulta Like '%FROM DocumentoIngreso DI Left Join Bodega B%'"))

                ' La plantilla abierta desde la lista lleva a sus líneas y a sus campos de ingreso y de salida.
                N.Abre("/LORSANIX/Catalogos/PDFCab.aspx")
                Busca(N, "Nombre", "R9 PDF Nuevo")
                SigueLiga(N, "PDF_ABC.aspx?IDPDF=8920")
                Dim Detalles As String = Web.HttpUtility.HtmlDecode(Regex.Match(N.Html, "<input[^>]*id=""cmdDetalles""[^>]*>").Value)
                Assert.DoesNotContain("disabled", Detalles)
                Assert.Contains("location.href='/LORSANIX/Catalogos/DetallePDF.aspx?IDPDF=' + document.Form1.txtIDPDF.value + '&IDTipoPDF=' + document.Form1.txtIDTipoPDF.value", Detalles)
                Assert.Equal("8920|2", N.Valor("txtIDPDF") & "|" & N.Valor("txtIDTipoPDF"))
                Assert.Contains("location.href='/LORSANIX/Catalogos/PDF_CamposIngreso.aspx' + location.search", Web.HttpUtility.HtmlDecode(N.Html))
                ' Su botón "Tipo de PDF" abre la selección de los tipos de PDF.
                N.Abre(Regex.Match(Web.HttpUtility.HtmlDecode(N.Html), "window\.open\('(/LORSANIX/Catalogos/comm_EntidadIDNom\.aspx\?Entidad=TipoPDF)'").Groups(1).Value)
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Tipo PDF 2", N.Texto)

                N.Abre("/LORSANIX/Catalogos/DetallePDF.aspx?IDPDF=8920&IDTipoPDF=2")
                Assert.Equal("1", N.Valor("txtIDDetallePDF"))
                LlenaYAcepta(N, {"txtCampo", "IDDocumentoIngreso", "txtXi", "10", "txtXf", "100", "txtYi", "20", "txtYf", "30"})
                Dim Linea As String = "Select Concat(Campo, '|', Xi, '|', Xf, '|', Yi, '|', Yf, '|', Coalesce(Valor, '')) From DetallePDF Where IDPDF = 8920 And IDDetallePDF = 1"
                Assert.Equal("IDDocumentoIngreso|10|100|20|30|", DB.ObtienePrimerDato(Linea))
                ClicEnGrid(N, "Seleccionar")
                Assert.Equal("IDDocumentoIngreso", N.Valor("txtCampo"))
                LlenaYAcepta(N, {"txtValor", "R9"})
                Assert.Contains("Información modificada", N.Html)
                Assert.Equal("IDDocumentoIngreso|10|100|20|30|R9", DB.ObtienePrimerDato(Linea))
                ClicEnGrid(N, "Seleccionar")
                N.Clic(N.Nombre("cmdBorrar"))
                Assert.Equal("", DB.ObtienePrimerDato(Linea))

                N.Abre("/LORSANIX/Catalogos/PDF_CamposIngreso.aspx?IDPDF=8920")
                N.Llena(N.Nombre("chkIDDI"), "on").Clic(N.Nombre("cmdArmar"))
                Assert.Equal("SELECT DI.IDDocumentoIngreso FROM DocumentoIngreso DI WHERE DI.IDDocumentoIngreso='#Documento#' GROUP BY DI.IDDocumentoIngreso", ConsultaArmada(N))
                N.Abre("/LORSANIX/Catalogos/PDF_CamposSalida.aspx?IDPDF=8920")
                N.Llena(N.Nombre("chkIDDS"), "on").Clic(N.Nombre("cmdArmarDS"))
                Assert.Equal("SELECT DS.IDDocumentoSalida FROM DocumentoSalida DS WHERE DS.IDDocumentoSalida='#Documento#' GROUP BY DS.IDDocumentoSalida", ConsultaArmada(N))

                CambiaYBorra(DB, N, "PDFCab", "IDPDF", "8920", "PDF_ABC.aspx?IDPDF=8920", "R9 PDF Nuevo", Consulta, "R9 PDF Cambiado|4|2",
                    "txtNombre", "R9 PDF Cambiado")
            End Sub)
    End Sub

    ' La consulta que la página armó en txtConsulta, con los espacios seguidos como uno solo.
    Private Shared Function ConsultaArmada(ByVal N As Navegador) As String
        Dim Texto As String = Regex.Match(N.Html, "<textarea[^>]*id=""txtConsulta""[^>]*>([^<]*)</textarea>").Groups(1).Value
        Return Regex.Replace(Web.HttpUtility.HtmlDecode(Texto), "\s+", " ").Trim()
    End Function

    ' Una plantilla con el número de otra la rechaza la base de datos y la página lo muestra.
    <Fact>
    Public Sub PlantillaPDFRepetidaNoSeAgrega()
        If EnOtroDominio() Then Return
        RepetidoConDatos(LimpiaPlantillasPDFR9, PlantillasPDFR9(), "PDF_ABC.aspx?IDPDF=0", "Select Nombre From PDF Where IDPDF = 8903", "R9 PDF 03",
                    "txtIDPDF", "8903", "txtNombre", "R9 PDF Otra", "txtIDTipoPDF", "2", "txtLineasDetalle", "1")
    End Sub

    ' La consulta de una plantilla nueva armada dos veces, y después la de salida, trae cada
    ' tabla una sola vez.
    <Fact>
    Public Sub PlantillaPDFArmadaOtraVezNoRepiteTablas()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre("J6USR", "", "",
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado("J6USR").Abre("/LORSANIX/Catalogos/PDF_ABC.aspx?IDPDF=0")
                N.Llena(N.Nombre("chkIDDI"), "on").Llena(N.Nombre("chknombodega"), "on").Clic(N.Nombre("cmdArmar"))
                N.Llena(N.Nombre("chkIDDI"), "on").Llena(N.Nombre("chknombodega"), "on").Clic(N.Nombre("cmdArmar"))
                Assert.Equal("SELECT DI.IDDocumentoIngreso,B.Nombre as NombreBodega FROM DocumentoIngreso DI Left Join Bodega B on DI.IDBodega=B.IDBodega WHERE DI.IDDocumentoIngreso='#Documento#' GROUP BY DI.IDDocumentoIngreso,B.Nombre",
                    ConsultaArmada(N))
                N.Llena(N.Nombre("ddlDocumento"), "1").Evento(N.Nombre("ddlDocumento"))
                N.Llena(N.Nombre("chkIDDS"), "on").Clic(N.Nombre("cmdArmarDS"))
                Assert.Equal("SELECT DS.IDDocumentoSalida FROM DocumentoSalida DS WHERE DS.IDDocumentoSalida='#Documento#' GROUP BY DS.IDDocumentoSalida", ConsultaArmada(N))
            End Sub)
    End Sub

    ' Las líneas de una plantilla ofrecen en su lista de campos los campos que la plantilla guarda.
    <Fact>
    Public Sub LineasPDFOfrecenLosCamposDeLaPlantilla()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre("J6USR", "Delete From PDF Where IDPDF = 4001; Delete From DetallePDF Where IDPDF = 4001",
            "Insert Into PDF (IDPDF, IDTipoPDF, Nombre, LineasDetalle, Campos) Values (4001, 2, 'J6 PDF', 5, 'IDDocumentoIngreso,NombreBodega')",
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado("J6USR").Abre("/LORSANIX/Catalogos/DetallePDF.aspx?IDPDF=4001&IDTipoPDF=2")
                Dim Lista As String = Regex.Match(N.Html, "<select[^>]*id=""ddlCampos""[\s\S]*?</select>").Value
                Assert.Contains(">IDDocumentoIngreso</option>", Lista)
                Assert.Contains(">NombreBodega</option>", Lista)
            End Sub)
    End Sub

    ' Una línea cuya fuente no está en el servidor se abre (sin fuente elegida) y, cambiada sin
    ' volver a escribir su tamaño, lo conserva; una línea con un número ya usado la rechaza la base de
    ' datos y la forma conserva lo escrito.
    <Fact>
    Public Sub LineaPDFConservaTamanoYLoEscrito()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre("J6USR", "Delete From PDF Where IDPDF = 4001; Delete From DetallePDF Where IDPDF = 4001",
            "Insert Into PDF (IDPDF, IDTipoPDF, Nombre, LineasDetalle, Campos) Values (4001, 2, 'J6 PDF', 5, 'IDDocumentoIngreso');" &
            " Insert Into DetallePDF (IDPDF, IDDetallePDF, Campo, Fuente, Tamaño, Xi, Xf, Yi, Yf) Values (4001, 1, 'IDDocumentoIngreso', 'J6 Fuente', '8', 10, 100, 20, 30)",
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado("J6USR").Abre("/LORSANIX/Catalogos/DetallePDF.aspx?IDPDF=4001&IDTipoPDF=2")
                ClicEnGrid(N, "Seleccionar")
                Assert.Equal("IDDocumentoIngreso", N.Valor("txtCampo"))
                LlenaYAcepta(N, {"txtValor", "J6"})
                Assert.Contains("Información modificada", N.Html)
                Assert.Equal("8|J6", DB.ObtienePrimerDato("Select Concat(Tamaño, '|', Valor) From DetallePDF Where IDPDF = 4001 And IDDetallePDF = 1"))

                N.Abre("/LORSANIX/Catalogos/DetallePDF.aspx?IDPDF=4001&IDTipoPDF=2")
                LlenaYAcepta(N, {"txtIDDetallePDF", "1", "txtCampo", "NombreBodega"})
                Assert.Contains("showErrorScript", N.Html)
                Assert.Equal("NombreBodega", N.Valor("txtCampo"))
            End Sub)
    End Sub

End Class