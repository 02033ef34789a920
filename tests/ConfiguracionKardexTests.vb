Imports System.Collections.Generic
Imports Xunit

' Trabajos de tipos de transacción, kardex y prioridades: tipos de transacción, kardex por
' ajuste, por ingreso y por salida, tipos de salida, tipos de proceso de bitácora, prioridades y
' prioridades de reabasto y de surtido; cada lista desde su línea del menú del sistema, con
' búsqueda, orden y paginación, y sus altas, cambios y bajas por su página _ABC. Datos propios:
' claves "S1..." y números 9650-9699; usuario S1USR.
Public Class ConfiguracionKardexTests
    Inherits PruebaEnSitio

    Private Const UsuarioS1 As String = "S1USR"
    Private Const MenuSistema As String = "men_IndexSistema"

    ' Once filas Tabla (IDCampo, Nombre[, Extra]) con números 9651 a 9661 y nombres Prefijo & "01" a "11".
    Private Shared Function OnceFilas(ByVal Tabla As String, ByVal Prefijo As String, Optional ByVal Campos As String = "", Optional ByVal Valores As String = "") As String
        Dim Alta As String = ""
        For i As Integer = 1 To 11
            Alta &= " Insert Into " & Tabla & " (ID" & Tabla & ", Nombre" & Campos & ") Values (" & (9650 + i) & ", '" & Prefijo & i.ToString("00") & "'" & Valores & ");"
        Next
        Return Alta
    End Function

    ' Clase de transacción 9650 y los tipos de transacción 9651 a 9661 ("S1 TT 01" a "11") de esa clase.
    Private Shared ReadOnly TiposTransaccionS1 As String = "Insert Into ClaseTipoTransaccion (IDClaseTipoTransaccion, Nombre) Values (9650, 'S1 Clase');" &
        OnceFilas("TipoTransaccion", "S1 TT ", ", IDClaseTipoTransaccion", ", 9650")
    Private Const LimpiaTiposTransaccionS1 As String = "Delete From ClaseTipoTransaccion Where IDClaseTipoTransaccion = 9650;" &
        " Delete From TipoTransaccion Where IDTipoTransaccion Between 9650 And 9699"

    ' Desde el menú del sistema, la lista de tipos de transacción (sólo consulta, sin Alta)
    ' busca por nombre, ordena por nombre en ambos sentidos y pagina de diez; también busca por el
    ' nombre de la clase.
    <Fact>
    Public Sub TiposTransaccionListaBuscaOrdenaYPagina()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioS1, LimpiaTiposTransaccionS1, TiposTransaccionS1,
            Sub(DB)
                Dim N As Navegador = DesdeElMenu(UsuarioS1, "Tipos de transacción", "TipoTransaccion", MenuSistema)
                Assert.DoesNotContain("id=""cmdAlta""", N.Html)
                BuscaOrdenaYPagina(N, "Nombre", "S1 TT", "Nombre", "S1 TT ")
                N.Llena(N.Nombre("chkPaginacion"), "").Evento(N.Nombre("chkPaginacion"))
                Busca(N, "ClaseTipoTransaccion", "S1 Cla")
                Assert.Contains("Registros: 11", N.Texto)
                Assert.Contains("S1 Clase", N.Texto)
            End Sub)
    End Sub

    ' Bodega 9650, compañía 9650 (otra que la del usuario), tipo de ingreso y de salida 9650, los tipos
    ' de transacción S1, el 9662 ("S1 TT Nuevo") y el 9663 ("S1 TT Otra").
    Private Shared ReadOnly KardexS1 As String = TiposTransaccionS1 &
        " Insert Into Bodega (IDBodega, Nombre, RazonSocial) Values (9650, 'Bodega S1', 'Bodega S1');" &
        " Insert Into Compania (IDCompania, Nombre) Values (9650, 'Compania S1');" &
        " Insert Into TipoIngreso (IDTipoIngreso, Nombre) Values (9650, 'S1 Ingreso');" &
        " Insert Into TipoSalida (IDTipoSalida, Nombre) Values (9650, 'S1 Salida');" &
        " Insert Into TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) Values (9662, 9650, 'S1 TT Nuevo');" &
        " Insert Into TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) Values (9663, 9650, 'S1 TT Otra');"
    Private Const LimpiaKardexS1 As String = LimpiaTiposTransaccionS1 & "; Delete From Bodega Where IDBodega = 9650;" &
        " Delete From Compania Where IDCompania = 9650; Delete From TipoIngreso Where IDTipoIngreso = 9650;" &
        " Delete From TipoSalida Where IDTipoSalida = 9650; Delete From CreaKardexAjuste Where IDBodega = 9650;" &
        " Delete From CreaKardexIngreso Where IDBodega = 9650; Delete From CreaKardexSalida Where IDBodega = 9650"

    ' Las columnas de la llave de CreaKardex & Tipo ("Ajuste", "Ingreso" o "Salida") antes del tipo
    ' de transacción: bodega, compañía y, en ingreso y salida, su tipo.
    Private Shared Function LlaveKardex(ByVal Tipo As String) As String()
        If Tipo = "Ajuste" Then Return New String() {"IDBodega", "IDCompania"}
        Return New String() {"IDBodega", "IDCompania", "IDTipo" & Tipo}
    End Function

    ' Una fila de CreaKardex & Tipo de la bodega 9650, la compañía Compania (y el tipo 9650 de ingreso o salida).
    Private Shared Function FilaKardex(ByVal Tipo As String, ByVal Compania As Integer, ByVal IDTipoTransaccion As Integer, ByVal Signo As String) As String
        Return " Insert Into CreaKardex" & Tipo & " (" & String.Join(", ", LlaveKardex(Tipo)) & ", IDTipoTransaccion, Tipo) Values (9650, " & Compania &
            If(Tipo = "Ajuste", "", ", 9650") & ", " & IDTipoTransaccion & ", '" & Signo & "');"
    End Function

    ' La dirección de la página CreaKardex & Tipo & "_ABC": en alta (Alta) con ceros, si no con la
    ' llave de la fila 9662 de la compañía 1 (y el tipo 9650 de ingreso o salida).
    Private Shared Function PaginaKardex(ByVal Tipo As String, ByVal Alta As Boolean) As String
        Dim Valores As String() = If(Alta, New String() {"0", "0", "0"}, New String() {"9650", "1", "9650"})
        Dim Partes As New List(Of String)
        For i As Integer = 0 To LlaveKardex(Tipo).Length - 1
            Partes.Add(LlaveKardex(Tipo)(i) & "=" & Valores(i))
        Next
        Partes.Add("IDTipoTransaccion=" & If(Alta, "0", "9662"))
        Return "CreaKardex" & Tipo & "_ABC.aspx?" & String.Join("&", Partes.ToArray())
    End Function

    ' Los campos de la llave en la página _ABC (la compañía la pone la sesión) y el signo.
    Private Shared Function CamposKardex(ByVal Tipo As String, ByVal IDTipoTransaccion As String, ByVal Signo As String) As String()
        If Tipo = "Ajuste" Then Return New String() {"txtIDBodega", "9650", "txtIDTipoTransaccion", IDTipoTransaccion, "ddlTipo", Signo}
        Return New String() {"txtIDBodega", "9650", "txtIDTipo" & Tipo, "9650", "txtIDTipoTransaccion", IDTipoTransaccion, "ddlTipo", Signo}
    End Function

    ' Desde el menú del sistema, la lista de kardex por Tipo busca la bodega 9650 (sólo las once
    ' filas de la compañía del usuario, no la de la compañía 9650), ordena por tipo de transacción
    ' en ambos sentidos y pagina de diez; una fila se agrega desde Alta con la compañía de la sesión,
    ' se cambia de signo y se borra por su página _ABC.
    Private Shared Sub KardexListaAltaCambioYBaja(ByVal Tipo As String, ByVal Texto As String)
        Dim Alta As String = KardexS1 & FilaKardex(Tipo, 9650, 9663, "+")
        For i As Integer = 1 To 11
            Alta &= FilaKardex(Tipo, 1, 9650 + i, "+")
        Next
        ConDatos(UsuarioS1, LimpiaKardexS1, Alta,
            Sub(DB)
                Dim N As Navegador = DesdeElMenu(UsuarioS1, Texto, "CreaKardex" & Tipo, MenuSistema)
                BuscaOrdenaYPagina(N, "IDBodega", "9650", "NombreTipoTransaccion", "S1 TT ")
                Assert.DoesNotContain("S1 TT Otra", N.Texto)

                AltaDesdeLista(N, PaginaKardex(Tipo, True), CamposKardex(Tipo, "9662", "-"))
                Dim Consulta As String = "Select Concat(IDCompania, '|', Tipo) From CreaKardex" & Tipo & " Where IDBodega = 9650 And IDTipoTransaccion = 9662"
                Assert.Equal("1|-", DB.ObtienePrimerDato(Consulta))

                CambiaYBorra(DB, N, "CreaKardex" & Tipo, "IDTipoTransaccion", "9662", PaginaKardex(Tipo, False).Replace("&", "&amp;"), "S1 TT Nuevo",
                    Consulta, "1|+", "ddlTipo", "+")
            End Sub)
    End Sub

    ' Kardex por ajuste: lista, alta, cambio y baja.
    <Fact>
    Public Sub KardexAjusteListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        KardexListaAltaCambioYBaja("Ajuste", "Kardex por ajuste")
    End Sub

    ' Kardex por ingreso: lista, alta, cambio y baja.
    <Fact>
    Public Sub KardexIngresoListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        KardexListaAltaCambioYBaja("Ingreso", "Kardex por ingreso")
    End Sub

    ' Kardex por salida: lista, alta, cambio y baja.
    <Fact>
    Public Sub KardexSalidaListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        KardexListaAltaCambioYBaja("Salida", "Kardex por salida")
    End Sub

    ' En cada kardex, una llave que ya existe la rechaza la base de datos y la
    ' página lo muestra; la fila guardada no cambia de signo.
    <Fact>
    Public Sub KardexRepetidoNoSeAgrega()
        If EnOtroDominio() Then Return
        Dim Alta As String = KardexS1
        For Each Tipo As String In New String() {"Ajuste", "Ingreso", "Salida"}
            Alta &= FilaKardex(Tipo, 1, 9651, "+")
        Next
        ConDatos(UsuarioS1, LimpiaKardexS1, Alta,
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(UsuarioS1)
                For Each Tipo As String In New String() {"Ajuste", "Ingreso", "Salida"}
                    RepetidoNoSeAgrega(N, DB, PaginaKardex(Tipo, True),
                        "Select Tipo From CreaKardex" & Tipo & " Where IDBodega = 9650 And IDTipoTransaccion = 9651", "+", CamposKardex(Tipo, "9651", "-"))
                Next
            End Sub)
    End Sub

    ' Desde el menú del sistema, la lista de Tabla (TipoSalida o TipoProcesoBitacora, con su campo
    ' SI/NO Campo) busca por nombre, ordena por nombre en ambos sentidos y pagina de diez; Alta abre
    ' la página _ABC con el número siguiente al mayor, donde una fila se agrega (el apóstrofo del
    ' nombre no se guarda), y luego se cambia y se borra.
    Private Shared Sub CatalogoListaAltaCambioYBaja(ByVal Tabla As String, ByVal Texto As String, ByVal Campo As String)
        ConDatos(UsuarioS1, "Delete From " & Tabla & " Where ID" & Tabla & " Between 9650 And 9699", OnceFilas(Tabla, "S1 Fila ", ", " & Campo, ", 'NO'"),
            Sub(DB)
                Dim N As Navegador = DesdeElMenu(UsuarioS1, Texto, Tabla, MenuSistema)
                BuscaOrdenaYPagina(N, "Nombre", "S1 Fila", "Nombre", "S1 Fila ")

                AltaDesdeLista(N, Tabla & "_ABC.aspx?ID" & Tabla & "=0", "txtID", "9670", "txtNombre", "S1 D'Nueva", "ddl" & Campo, "SI")
                Dim Consulta As String = "Select Concat(Nombre, '|', " & Campo & ") From " & Tabla & " Where ID" & Tabla & " = 9670"
                Assert.Equal("S1 DNueva|SI", DB.ObtienePrimerDato(Consulta))
                Assert.True(CLng(N.Valor("txtID")) > 9670, N.Valor("txtID"))

                CambiaYBorra(DB, N, Tabla, "ID" & Tabla, "9670", Tabla & "_ABC.aspx?ID" & Tabla & "=9670", "S1 DNueva",
                    Consulta, "S1 Cambiada|NO", "txtNombre", "S1 Cambiada", "ddl" & Campo, "NO")
            End Sub)
    End Sub

    ' Tipos de salida: lista, alta, cambio y baja.
    <Fact>
    Public Sub TiposSalidaListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        CatalogoListaAltaCambioYBaja("TipoSalida", "Tipos de salida", "Fraccionar")
    End Sub

    ' Tipos de proceso de bitácora: lista, alta, cambio y baja.
    <Fact>
    Public Sub TiposProcesoBitacoraListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        CatalogoListaAltaCambioYBaja("TipoProcesoBitacora", "Tipos de proceso de bitácora", "Activo")
    End Sub

    ' Un número de tipo de salida o de proceso de bitácora que ya existe lo rechaza la
    ' base de datos y la página lo muestra; la fila guardada no cambia.
    <Fact>
    Public Sub TipoSalidaYProcesoRepetidoNoSeAgrega()
        If EnOtroDominio() Then Return
        Dim Tablas As String() = {"TipoSalida", "TipoProcesoBitacora"}
        Dim Limpia As String = ""
        Dim Alta As String = ""
        For Each Tabla As String In Tablas
            Limpia &= " Delete From " & Tabla & " Where ID" & Tabla & " Between 9650 And 9699;"
            Alta &= " Insert Into " & Tabla & " (ID" & Tabla & ", Nombre) Values (9651, 'S1 Guardada');"
        Next
        ConDatos(UsuarioS1, Limpia, Alta,
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(UsuarioS1)
                For Each Tabla As String In Tablas
                    RepetidoNoSeAgrega(N, DB, Tabla & "_ABC.aspx?ID" & Tabla & "=0", "Select Nombre From " & Tabla & " Where ID" & Tabla & " = 9651", "S1 Guardada",
                        "txtID", "9651", "txtNombre", "S1 Otra")
                Next
            End Sub)
    End Sub

    Private Const LimpiaPrioridadS1 As String = "Delete From Prioridad Where IDPrioridad Between 9650 And 9699"

    ' Desde el menú del sistema, la lista de prioridades busca por nombre, ordena por nombre en
    ' ambos sentidos y pagina de diez; Alta abre Prioridad_ABC, donde una prioridad se agrega (con
    ' porcentaje 100) y vuelve a la lista; luego se cambia y se borra por su liga, que lleva el nombre.
    <Fact>
    Public Sub PrioridadesListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioS1, LimpiaPrioridadS1, OnceFilas("Prioridad", "S1 Pri "),
            Sub(DB)
                Dim N As Navegador = DesdeElMenu(UsuarioS1, "Prioridades", "Prioridad", MenuSistema)
                BuscaOrdenaYPagina(N, "Nombre", "S1 Pri", "Nombre", "S1 Pri ")

                SigueBoton(N, "cmdAlta")
                Assert.Equal("Catalogos/Prioridad_ABC.aspx?IDPrioridad=0&Nombre=0", N.Pagina)
                LlenaYAcepta(N, New String() {"txtIDPrioridad", "9670", "txtNombrePrioridad", "S1 Pri Nueva"})
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal("Catalogos/Prioridad.aspx", N.Pagina)
                Assert.Equal("S1 Pri Nueva|100", DB.ObtienePrimerDato("Select Concat(Nombre, '|', Cast(Porcentaje As Int)) From Prioridad Where IDPrioridad = 9670"))

                Busca(N, "IDPrioridad", "9670")
                SigueLiga(N, "Prioridad_ABC.aspx?IDPrioridad=9670&amp;Nombre=S1+Pri+Nueva")
                Assert.Equal("S1 Pri Nueva", N.Valor("txtNombrePrioridad"))
                LlenaYAcepta(N, New String() {"txtNombrePrioridad", "S1 Pri Cambiada"})
                Assert.Equal("Catalogos/Prioridad.aspx", N.Pagina)
                Assert.Equal("S1 Pri Cambiada", DB.ObtienePrimerDato("Select Nombre From Prioridad Where IDPrioridad = 9670"))
                SigueLiga(N, "Prioridad_ABC.aspx?IDPrioridad=9670&amp;Nombre=S1+Pri+Cambiada")
                N.Clic(N.Nombre("cmdBorrar"))
                Assert.Equal("Catalogos/Prioridad.aspx", N.Pagina)
                Assert.Equal("", DB.ObtienePrimerDato("Select Nombre From Prioridad Where IDPrioridad = 9670"))
            End Sub)
    End Sub

    ' Un rol que sólo consulta prioridades (proceso 1 de 1.5.127) abre una prioridad sin los botones
    ' Aceptar ni Borrar.
    <Fact>
    Public Sub PrioridadSoloConsultaNoMuestraAceptarNiBorrar()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioS1, LimpiaPrioridadS1 & "; Delete From Permiso Where IDRol = 9650; Delete From Rol Where IDRol = 9650",
                 "Insert Into Prioridad (IDPrioridad, Nombre) Values (9651, 'S1 Guardada'); Insert Into Rol (IDRol, Nombre) Values (9650, 'Rol S1');" &
                 " Insert Into Permiso (IDProceso, IDSistema, IDModulo, IDSubModulo, IDRol) Values (1, 1, 5, 127, 9650); Insert Into UsuarioRol (IDUsuario, IDRol) Values ('S1USR', 9650)",
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(UsuarioS1)
                N.PonSesion("Rol", 9650L)
                N.Abre("/LORSANIX/Catalogos/Prioridad_ABC.aspx?IDPrioridad=9651&Nombre=S1+Guardada")
                Assert.Equal("S1 Guardada", N.Valor("txtNombrePrioridad"))
                Assert.DoesNotContain("id=""cmdAceptar""", N.Html)
                Assert.DoesNotContain("id=""cmdBorrar""", N.Html)
            End Sub)
    End Sub

    ' Una prioridad con un número que no es número la rechaza la página, y una con un número
    ' que ya existe la rechaza la base de datos; ninguna se agrega.
    <Fact>
    Public Sub PrioridadNoNumericaORepetidaNoSeAgrega()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioS1, LimpiaPrioridadS1, "Insert Into Prioridad (IDPrioridad, Nombre) Values (9651, 'S1 Guardada')",
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(UsuarioS1)
                Const Consulta As String = "Select Group_Concat(Nombre) From Prioridad Where Nombre Like 'S1%'"
                RepetidoNoSeAgrega(N, DB, "Prioridad_ABC.aspx?IDPrioridad=0&Nombre=0", Consulta, "S1 Guardada", "txtIDPrioridad", "S1X", "txtNombrePrioridad", "S1 Otra")
                Assert.Contains("El campo IDPrioridad debe ser numerico", N.Html)
                RepetidoNoSeAgrega(N, DB, "Prioridad_ABC.aspx?IDPrioridad=0&Nombre=0", Consulta, "S1 Guardada", "txtIDPrioridad", "9651", "txtNombrePrioridad", "S1 Otra")
            End Sub)
    End Sub

    ' Desde el menú del sistema, la lista de sólo consulta Tabla (sin Alta) busca por nombre, ordena
    ' por nombre en ambos sentidos y pagina de diez; también busca por su cadena de prioridad.
    Private Shared Sub PrioridadListaBuscaOrdenaYPagina(ByVal Tabla As String, ByVal Texto As String)
        ConDatos(UsuarioS1, "Delete From " & Tabla & " Where ID" & Tabla & " Between 9650 And 9699",
                 OnceFilas(Tabla, "S1 Pri ", ", CadenaPrioridad", ", 'S1 Cadena'"),
            Sub(DB)
                Dim N As Navegador = DesdeElMenu(UsuarioS1, Texto, Tabla, MenuSistema)
                Assert.DoesNotContain("id=""cmdAlta""", N.Html)
                BuscaOrdenaYPagina(N, "Nombre", "S1 Pri", "Nombre", "S1 Pri ")
                N.Llena(N.Nombre("chkPaginacion"), "").Evento(N.Nombre("chkPaginacion"))
                Busca(N, "CadenaPrioridad", "S1 Cad")
                Assert.Contains("Registros: 11", N.Texto)
            End Sub)
    End Sub

    ' Prioridades de reabasto: lista, búsqueda, orden y paginación.
    <Fact>
    Public Sub PrioridadesReabastoListaBuscaOrdenaYPagina()
        If EnOtroDominio() Then Return
        PrioridadListaBuscaOrdenaYPagina("PrioridadReabasto", "Prioridades de reabasto")
    End Sub

    ' Prioridades de surtido: lista, búsqueda, orden y paginación.
    <Fact>
    Public Sub PrioridadesSurtidoListaBuscaOrdenaYPagina()
        If EnOtroDominio() Then Return
        PrioridadListaBuscaOrdenaYPagina("PrioridadSurtido", "Prioridades de surtido")
    End Sub

End Class
