' Lets a user upload a CSV of product ID changes and, for each row, moves a product to its new ID
' across the inventory database, rescaling stored quantities by a conversion factor. The button
' click saves the upload in the configured temp folder. _CambiaIDProducto parses and validates
' every row into CambiaProducto_Class objects, and only if all rows pass does it send one T-SQL
' script per row, built by _ArmaConsulta, through DBNew_Class. Each script runs in its own
' transaction and returns 'EXITO' or the SQL error text, so rows already processed stay changed
' when a later row fails.
Option Strict Off
Imports System.io
Imports System.Configuration
Imports COM_SIC_Configuracion.cls00_Configuracion

Public Class CambiarIDProducto
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' A button disabled in the browser no longer posts back by itself, so the onclick script
    ''' disables it and then fires the same postback explicitly, blocking a second click while the
    ''' long run is in progress.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        cmdEjecuta.Attributes.Add("onclick", " this.disabled = true; " & ClientScript.GetPostBackEventReference(cmdEjecuta, ""))
    End Sub
    Private Sub cmdEjecuta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEjecuta.Click
        Dim strNombreArchivo As String
        Dim strArchivoDestinoTemp As String
        Dim strResponse As String

        ' A missing or zero-length upload skips all work and only shows the "select a CSV"
        ' message.
        If File1.PostedFile IsNot Nothing AndAlso File1.PostedFile.ContentLength > 0 Then 'Si se encuentra el archivo que se subio y esta correcto
            ' GetFileName keeps only the name part of the client's path, so the file lands
            ' directly in the temp folder.
            strNombreArchivo = Path.GetFileName(File1.PostedFile.FileName)  'Se obtiene el nombre del archivo

            ' The setting is concatenated directly with the name, so strRutaTemp must end with a
            ' path separator; e.g. "C:\Temp\" plus "cambios.csv" gives "C:\Temp\cambios.csv".
            strArchivoDestinoTemp = CStr(ConfigurationSettings.AppSettings.GetValues("strRutaTemp").GetValue(0) & strNombreArchivo) 'Se crea la ruta destino temporal
            strResponse = Nothing
            Try

                ' A leftover file from an earlier upload with the same name is removed before
                ' saving the new one.
                If System.IO.File.Exists(strArchivoDestinoTemp) Then 'Si ya existe el archiv temporal, se elimina
                    System.IO.File.Delete(strArchivoDestinoTemp)
                End If

                File1.PostedFile.SaveAs(strArchivoDestinoTemp) 'Guarda el archivo en la ruta temporal
                File1.Dispose()
                File1 = Nothing

                ' _CambiaIDProducto turns its own failures into the returned text, so the same
                ' "Interfaz" box shows success, validation errors and SQL errors alike.
                strResponse = _CambiaIDProducto(strArchivoDestinoTemp)
                Common_Class.DisplayMsg(Me, "Interfaz", strResponse, False)

            Catch ex As Exception
                Common_Class.DisplayMsg(Me, "Error Cambiar IDProducto", "Error: " & ex.Message, False)
            End Try
        Else
            Common_Class.DisplayMsg(Me, "Error Cambiar IDProducto", "Seleccione un archivo CSV para subir.", False)
        End If
    End Sub
    ''' <summary>
    ''' Works in two phases: every line is first parsed and validated, stopping at the first bad
    ''' record, then, only if all passed, each record's script is executed in file order. Returns a
    ''' validation message, the SQL error of the failing record, "EXITO, N productos modificados."
    ''' after N successful records, or an exception message. The path is passed ByRef but never
    ''' reassigned.
    ''' </summary>
    Private Function _CambiaIDProducto(ByRef ArchivoCSV As String) As String
        Dim srFile As StreamReader
        Dim _ListaCambiaProducto As New List(Of CambiaProducto_Class)
        Dim _Datos As New DBNew_Class
        Dim _Consulta As String
        Dim _Linea() As String
        ' During parsing _contador indexes the list and equals the number of accepted records; it
        ' is then reused as the loop variable when executing.
        Dim _contador As Long = 0
        Dim _res As String = Nothing
        Try
            srFile = New StreamReader(ArchivoCSV)

            ' Every line, including the first, is treated as a data record; there is no header
            ' row.
            While srFile.Peek <> -1
                ' Fields cannot contain commas, since the split has no quoting; a line with fewer
                ' than 11 fields makes _Linea(n) throw, which the outer Catch turns into the
                ' returned message.
                _Linea = Split(srFile.ReadLine, ",")

                _ListaCambiaProducto.Add(New CambiaProducto_Class)
                ' With Option Strict Off the text is converted implicitly into the Integer, Double
                ' and Long properties, and non-numeric text throws and aborts the whole file
                ' through the Catch. Columns 0 to 10 map to the properties in their declaration
                ' order.
                _ListaCambiaProducto.Item(_contador).IDCompania = _Linea(0)
                _ListaCambiaProducto.Item(_contador).IDProductoViejo = _Linea(1)
                _ListaCambiaProducto.Item(_contador).IDProductoNuevo = _Linea(2)
                _ListaCambiaProducto.Item(_contador).Nombre = _Linea(3)
                _ListaCambiaProducto.Item(_contador).EAN13 = _Linea(4)
                _ListaCambiaProducto.Item(_contador).DUN14 = _Linea(5)
                _ListaCambiaProducto.Item(_contador).UnidadXCaja = _Linea(6)
                _ListaCambiaProducto.Item(_contador).CajaXConjunto = _Linea(7)
                _ListaCambiaProducto.Item(_contador).CamaConjunto = _Linea(8)
                ' An empty factor column compares equal to Nothing, so Nothing is assigned and the
                ' Double property becomes 0; e.g. a line ending ",,4" gives
                ' FactorConversionMultiplica 0 and FactorConversionDivide 4.
                _ListaCambiaProducto.Item(_contador).FactorConversionMultiplica = IIf(_Linea(9) = Nothing, Nothing, _Linea(9))
                _ListaCambiaProducto.Item(_contador).FactorConversionDivide = IIf(_Linea(10) = Nothing, Nothing, _Linea(10))

                ' Checks run in this order and the first failing record ends parsing; because _res
                ' is then set, no SQL runs at all. Comparisons with Nothing also match empty
                ' strings, and zero counts are rejected. These messages report the zero-based
                ' _contador, while the factor messages below add 1.
                If _ListaCambiaProducto.Item(_contador).IDCompania = 0 Then
                    _res = "El registro " & _contador.ToString & " no tiene compañia."
                    Exit While
                ElseIf _ListaCambiaProducto.Item(_contador).IDProductoViejo = Nothing Then
                    _res = "El registro " & _contador.ToString & " no tiene IDProductoViejo."
                    Exit While
                ElseIf _ListaCambiaProducto.Item(_contador).IDProductoNuevo = Nothing Then
                    _res = "El registro " & _contador.ToString & " no tiene IDProductoNuevo."
                    Exit While
                ElseIf _ListaCambiaProducto.Item(_contador).Nombre = Nothing Then
                    _res = "El registro " & _contador.ToString & " no tiene Nombre."
                    Exit While
                ElseIf _ListaCambiaProducto.Item(_contador).UnidadXCaja = 0 Then
                    _res = "El registro " & _contador.ToString & " no tiene UnidadXCaja."
                    Exit While
                ElseIf _ListaCambiaProducto.Item(_contador).CajaXConjunto = 0 Then
                    _res = "El registro " & _contador.ToString & " no tiene CajaXConjunto."
                    Exit While
                ElseIf _ListaCambiaProducto.Item(_contador).CamaConjunto = 0 Then
                    _res = "El registro " & _contador.ToString & " no tiene CamaConjunto."
                    Exit While
                ElseIf _ListaCambiaProducto.Item(_contador).FactorConversionMultiplica = 0 And _ListaCambiaProducto.Item(_contador).FactorConversionDivide = 0 Then
                    _res = "El registro " & (_contador + 1).ToString & " no tiene FactorConversionMultiplica ni FactorConversionDivide."
                    Exit While
                ElseIf _ListaCambiaProducto.Item(_contador).FactorConversionMultiplica <> 0 And _ListaCambiaProducto.Item(_contador).FactorConversionDivide <> 0 Then
                    _res = "El registro " & (_contador + 1).ToString & " no puede tener ambos campos de FactorConversionMultiplica-FactorConversionDivide."
                    Exit While
                End If

                ' Incremented only after a record passes, so on a validation exit it still points
                ' at the failing record.
                _contador += 1
            End While

            ' _res is still empty here only when every line validated; _contador > 0 excludes an
            ' empty file.
            If _contador > 0 AndAlso _res = Nothing Then
                For _contador = 0 To _ListaCambiaProducto.Count - 1
                    _Consulta = Me._ArmaConsulta(_ListaCambiaProducto(_contador))
                    ' The script's first result is either 'EXITO' from its TRY block or
                    ' error_message() from its CATCH block, so anything other than "EXITO" is
                    ' treated as the failure text.
                    _res = _Datos.ObtienePrimerDato(_Consulta)
                    ' Each record commits in its own transaction, so on failure the earlier
                    ' records remain changed and the loop stops; the message numbers records from
                    ' 1.
                    If _res <> "EXITO" Then
                        _res = "Error en el registro " & (_contador + 1).ToString & " los productos anteriores a este registro si se reliazo el cambio. Error: " & _res
                        Exit For
                    Else
                        ' _res is overwritten by the next record's result, so only the last
                        ' success text survives: with three records the final text is "EXITO, 3
                        ' productos modificados."
                        _res &= ", " & (_contador + 1).ToString & " productos modificados."
                    End If
                Next
            Else
                ' Keeps any validation message; only a file with no lines gets the "no records"
                ' text.
                If _res = Nothing Then
                    _res = "No tiene registros el archivo csv"
                End If
            End If


        Catch ex As Exception
            ' Parsing, conversion and database exceptions all end here and are returned as plain
            ' text instead of propagating to the click handler.
            _res = ex.Message
        Finally
            ' The reader is closed in Finally so the saved CSV is released on the normal path and
            ' after a caught exception.
            _Datos = Nothing
            srFile.Close()
            srFile.Dispose()
            srFile = Nothing
        End Try
        Return (_res)


    End Function

    ''' <summary>
    ''' Builds one self-contained T-SQL batch that moves a single product to its new ID. Values are
    ''' inlined as literals: text fields get single quotes doubled, numbers are concatenated in
    ''' their string form. The batch copies the Producto row under the new ID, re-keys and rescales
    ''' the dependent tables, deletes the old rows, and selects 'EXITO' before committing; any error
    ''' jumps to CATCH, which selects the message and rolls back.
    ''' </summary>
    Private Function _ArmaConsulta(ByRef _CambiaProducto As CambiaProducto_Class) As String
        Dim _Consulta As String = "BEGIN TRY" & vbCrLf
        _Consulta &= "BEGIN TRAN" & vbCrLf
        _Consulta &= vbTab & "DECLARE @IDCompania INT, @IDProductoViejo VARCHAR(40),@IDProductoNuevo VARCHAR(40), @Nombre VARCHAR(100)" & vbCrLf
        _Consulta &= vbTab & "DECLARE @UnidadXCaja DECIMAL(8,2),@CajaXConjunto DECIMAL(8,0),@CamaConjunto DECIMAL(8,0)" & vbCrLf
        ' @DivOMul selects the arithmetic for every quantity below: 1 divides by @Conversion, 0
        ' multiplies.
        _Consulta &= vbTab & "DECLARE @Conversion Decimal(8,2),@DivOMul BIT --1 Dividir 0 Multiplicar" & vbCrLf
        _Consulta &= vbTab & vbTab & vbTab & vbCrLf
        _Consulta &= vbTab & "SET @IDCompania=" & _CambiaProducto.IDCompania & vbCrLf
        _Consulta &= vbTab & "SET @IDProductoViejo='" & Replace(_CambiaProducto.IDProductoViejo, "'", "''") & "'" & vbCrLf
        _Consulta &= vbTab & "SET @IDProductoNuevo='" & Replace(_CambiaProducto.IDProductoNuevo, "'", "''") & "'" & vbCrLf
        _Consulta &= vbTab & "SET @UnidadXCaja=" & _CambiaProducto.UnidadXCaja & vbCrLf
        _Consulta &= vbTab & "SET @CajaXConjunto=" & _CambiaProducto.CajaXConjunto & vbCrLf
        _Consulta &= vbTab & "SET @CamaConjunto=" & _CambiaProducto.CamaConjunto & vbCrLf

        ' Divide takes precedence when non-zero; validation leaves only one factor set. Example:
        ' Divide 12 gives @Conversion=12 and @DivOMul=1, so a stored Cantidad of 24 becomes 2;
        ' Multiplica 12 instead turns 2 into 24.
        If _CambiaProducto.FactorConversionDivide <> 0 Then
            _Consulta &= vbTab & "SET @Conversion=" & _CambiaProducto.FactorConversionDivide & vbCrLf
            _Consulta &= vbTab & "SET @DivOMul=1 --1 Dividir 0 Multiplicar" & vbCrLf
        Else
            If _CambiaProducto.FactorConversionMultiplica <> 0 Then
                _Consulta &= vbTab & "SET @Conversion=" & _CambiaProducto.FactorConversionMultiplica & vbCrLf
                _Consulta &= vbTab & "SET @DivOMul=0 --1 Dividir 0 Multiplicar" & vbCrLf
            End If
        End If

        _Consulta &= vbTab & vbCrLf
        'Crear tabla temporal de prodcuto para cambio de idproducto y nombre si hubiera
        _Consulta &= vbTab & "select*into #tmp from Producto where IDCompania=@IDCompania and idproducto=@IDProductoViejo " & vbCrLf
        ' The copied row keeps every other Producto column; only the ID, the name and optionally
        ' EAN13/DUN14 change. The new row is inserted before the dependent tables are re-keyed and
        ' the old row is deleted only at the end, so both IDs exist in Producto while the other
        ' tables move.
        _Consulta &= vbTab & "update #tmp set IDProducto=@IDProductoNuevo,Nombre='" & Replace(_CambiaProducto.Nombre, "'", "''") & "'" & vbCrLf
        ' A blank EAN13 or DUN14 keeps the copied value; these fragments extend the same UPDATE,
        ' and the next line's leading tab separates it from the INSERT.
        If _CambiaProducto.EAN13 <> Nothing Then
            _Consulta &= "   ,EAN13='" & Replace(_CambiaProducto.EAN13, "'", "''") & "'"
        End If
        If _CambiaProducto.DUN14 <> Nothing Then
            _Consulta &= "   ,DUN14='" & Replace(_CambiaProducto.DUN14, "'", "''") & "'"
        End If

        ' SELECT * into Producto relies on #tmp having exactly Producto's columns in the same
        ' order, which SELECT INTO guarantees.
        _Consulta &= vbTab & "insert into Producto select*from #tmp" & vbCrLf
        _Consulta &= vbTab & "drop table #tmp" & vbCrLf
        _Consulta &= "" & vbCrLf
        'UbicacionProductoInventario
        _Consulta &= vbTab & "IF @DivOMul=1 BEGIN" & vbCrLf
        ' Location stock tables, current and historical in both plain and Sis variants, get the
        ' new ID and the scaled Cantidad in the same statement.
        _Consulta &= vbTab & vbTab & "Update UbicacionProductoInventario set idproducto=@IDProductoNuevo,Cantidad=Cantidad/@Conversion where IDCompania=@IDCompania and idproducto=@IDProductoViejo" & vbCrLf
        _Consulta &= vbTab & vbTab & "Update UbicacionProductoInventarioSis set idproducto=@IDProductoNuevo,Cantidad=Cantidad/@Conversion where IDCompania=@IDCompania and idproducto=@IDProductoViejo" & vbCrLf
        _Consulta &= vbTab & vbTab & "Update HistUbicacionProductoInv set idproducto=@IDProductoNuevo,Cantidad=Cantidad/@Conversion where IDCompania=@IDCompania and idproducto=@IDProductoViejo" & vbCrLf
        _Consulta &= vbTab & vbTab & "Update HistUbicacionProductoInvSis set idproducto=@IDProductoNuevo,Cantidad=Cantidad/@Conversion where IDCompania=@IDCompania and idproducto=@IDProductoViejo" & vbCrLf
        _Consulta &= vbTab & "END ELSE BEGIN" & vbCrLf
        _Consulta &= vbTab & vbTab & "Update UbicacionProductoInventario set idproducto=@IDProductoNuevo,Cantidad=Cantidad*@Conversion where IDCompania=@IDCompania and idproducto=@IDProductoViejo" & vbCrLf
        _Consulta &= vbTab & vbTab & "Update UbicacionProductoInventarioSis set idproducto=@IDProductoNuevo,Cantidad=Cantidad*@Conversion where IDCompania=@IDCompania and idproducto=@IDProductoViejo" & vbCrLf
        _Consulta &= vbTab & vbTab & "Update HistUbicacionProductoInv set idproducto=@IDProductoNuevo,Cantidad=Cantidad*@Conversion where IDCompania=@IDCompania and idproducto=@IDProductoViejo" & vbCrLf
        _Consulta &= vbTab & vbTab & "Update HistUbicacionProductoInvSis set idproducto=@IDProductoNuevo,Cantidad=Cantidad*@Conversion where IDCompania=@IDCompania and idproducto=@IDProductoViejo" & vbCrLf
        _Consulta &= vbTab & "END" & vbCrLf
        ' Opening inventory of the old product is deleted rather than carried over to the new ID.
        _Consulta &= vbTab & "delete from InventarioInicial where IDCompania=@IDCompania and idproducto=@IDProductoViejo" & vbCrLf
        _Consulta &= "" & vbCrLf

        'RegistroSurtido
        _Consulta &= vbTab & "IF @DivOMul=1 BEGIN" & vbCrLf
        ' Picking records, assignments and task details scale both the requested or assigned and
        ' the picked or loaded quantities, so they stay in one unit.
        _Consulta &= vbTab & vbTab & "Update RegistroSurtido set idproducto=@IDProductoNuevo, CantidadSurtida=CantidadSurtida/@Conversion," & vbCrLf
        _Consulta &= vbTab & vbTab & vbTab & "CantidadCargada=CantidadCargada/@Conversion where IDCompania=@IDCompania and idproducto=@IDProductoViejo" & vbCrLf
        _Consulta &= vbTab & vbTab & "Update DetalleAsignaExistencia set idproducto=@IDProductoNuevo, CantidadAsignada=CantidadAsignada/@Conversion where IDCompania=@IDCompania and idproducto=@IDProductoViejo" & vbCrLf
        _Consulta &= vbTab & vbTab & "Update DetalleTareaSurtido set idproducto=@IDProductoNuevo, CantidadRequerida=CantidadRequerida/@Conversion," & vbCrLf
        _Consulta &= vbTab & vbTab & vbTab & "CantidadSurtida=CantidadSurtida/@Conversion where IDCompania=@IDCompania and idproducto=@IDProductoViejo" & vbCrLf
        _Consulta &= vbTab & "END ELSE BEGIN" & vbCrLf
        _Consulta &= vbTab & vbTab & "Update RegistroSurtido set idproducto=@IDProductoNuevo, CantidadSurtida=CantidadSurtida*@Conversion," & vbCrLf
        _Consulta &= vbTab & vbTab & vbTab & "CantidadCargada=CantidadCargada*@Conversion where IDCompania=@IDCompania and idproducto=@IDProductoViejo" & vbCrLf
        _Consulta &= vbTab & vbTab & "Update DetalleAsignaExistencia set idproducto=@IDProductoNuevo, CantidadAsignada=CantidadAsignada*@Conversion where IDCompania=@IDCompania and idproducto=@IDProductoViejo" & vbCrLf
        _Consulta &= vbTab & vbTab & "Update DetalleTareaSurtido set idproducto=@IDProductoNuevo, CantidadRequerida=CantidadRequerida*@Conversion," & vbCrLf
        _Consulta &= vbTab & vbTab & vbTab & "CantidadSurtida=CantidadSurtida*@Conversion where IDCompania=@IDCompania and idproducto=@IDProductoViejo" & vbCrLf
        _Consulta &= vbTab & "END" & vbCrLf
        ' Restock task details of the old product are deleted, not moved.
        _Consulta &= vbTab & "delete from DetalleTareaResurtido where IDCompania=@IDCompania and idproducto=@IDProductoViejo" & vbCrLf
        _Consulta &= vbTab & "" & vbCrLf
        'histtransconjunto-transconjunto-tarea
        _Consulta &= vbTab & "IF @DivOMul=1 BEGIN" & vbCrLf
        ' TransConjunto and Conjunto also receive the new UnidadXCaja and CajaXConjunto from the
        ' CSV, and InventarioBodega scales both Inventario and Asignado so assigned stock stays
        ' comparable with stock on hand.
        _Consulta &= vbTab & vbTab & "Update HistTransConjunto set idproducto=@IDProductoNuevo, Cantidad=Cantidad/@Conversion where IDCompania=@IDCompania and idproducto=@IDProductoViejo" & vbCrLf
        _Consulta &= vbTab & vbTab & "Update TransConjunto set idproducto=@IDProductoNuevo,UnidadXCaja=@UnidadXCaja, CajaXConjunto=@CajaXConjunto, Cantidad=Cantidad/@Conversion where IDCompania=@IDCompania and idproducto=@IDProductoViejo" & vbCrLf
        _Consulta &= vbTab & vbTab & "Update Conjunto set idproducto=@IDProductoNuevo,UnidadXCaja=@UnidadXCaja, CajaXConjunto=@CajaXConjunto, Cantidad=Cantidad/@Conversion where IDCompania=@IDCompania and idproducto=@IDProductoViejo" & vbCrLf
        _Consulta &= vbTab & vbTab & "Update InventarioBodega set idproducto=@IDProductoNuevo,Inventario=Inventario/@Conversion,Asignado=Asignado/@Conversion where IDCompania=@IDCompania and idproducto=@IDProductoViejo" & vbCrLf
        _Consulta &= vbTab & "END ELSE BEGIN" & vbCrLf
        _Consulta &= vbTab & vbTab & "Update HistTransConjunto set idproducto=@IDProductoNuevo, Cantidad=Cantidad*@Conversion where IDCompania=@IDCompania and idproducto=@IDProductoViejo" & vbCrLf
        _Consulta &= vbTab & vbTab & "Update TransConjunto set idproducto=@IDProductoNuevo,UnidadXCaja=@UnidadXCaja, CajaXConjunto=@CajaXConjunto, Cantidad=Cantidad*@Conversion where IDCompania=@IDCompania and idproducto=@IDProductoViejo" & vbCrLf
        _Consulta &= vbTab & vbTab & "Update Conjunto set idproducto=@IDProductoNuevo,UnidadXCaja=@UnidadXCaja, CajaXConjunto=@CajaXConjunto, Cantidad=Cantidad*@Conversion where IDCompania=@IDCompania and idproducto=@IDProductoViejo" & vbCrLf
        _Consulta &= vbTab & vbTab & "Update InventarioBodega set idproducto=@IDProductoNuevo,Inventario=Inventario*@Conversion,Asignado=Asignado*@Conversion where IDCompania=@IDCompania and idproducto=@IDProductoViejo" & vbCrLf
        _Consulta &= vbTab & "END" & vbCrLf
        _Consulta &= "" & vbCrLf

        ''DetallesIngresos-salida-TransDetalleIngreso
        _Consulta &= vbTab & "IF @DivOMul=1 BEGIN" & vbCrLf
        ' Receipt and shipment detail lines scale every quantity column together in one UPDATE per
        ' table.
        _Consulta &= vbTab & vbTab & "Update TransDetalleIngreso " & vbCrLf
        _Consulta &= vbTab & vbTab & "SET idproducto=@IDProductoNuevo,CantidadImportada=CantidadImportada/@Conversion, " & vbCrLf
        _Consulta &= vbTab & vbTab & vbTab & "CantidadPedida=CantidadPedida/@Conversion, CantidadRecibida=CantidadRecibida/@Conversion, " & vbCrLf
        _Consulta &= vbTab & vbTab & vbTab & "CantidadAduana=CantidadAduana/@Conversion where IDCompania=@IDCompania and idproducto=@IDProductoViejo" & vbCrLf
        _Consulta &= vbTab & vbTab & "Update DetalleIngreso set idproducto=@IDProductoNuevo,CantidadImportada=CantidadImportada/@Conversion, " & vbCrLf
        _Consulta &= vbTab & vbTab & vbTab & "CantidadPedida=CantidadPedida/@Conversion, CantidadRecibida=CantidadRecibida/@Conversion, " & vbCrLf
        _Consulta &= vbTab & vbTab & vbTab & "CantidadAduana=CantidadAduana/@Conversion where IDCompania=@IDCompania and idproducto=@IDProductoViejo" & vbCrLf
        _Consulta &= vbTab & vbTab & "Update DetalleSalida set idproducto=@IDProductoNuevo,CantidadImportada=CantidadImportada/@Conversion, " & vbCrLf
        _Consulta &= vbTab & vbTab & vbTab & "CantidadRequerida=CantidadRequerida/@Conversion, CantidadAsignada=CantidadAsignada/@Conversion, " & vbCrLf
        _Consulta &= vbTab & vbTab & vbTab & "CantidadSurtida=CantidadSurtida/@Conversion,CantidadCargada=CantidadCargada/@Conversion " & vbCrLf
        _Consulta &= vbTab & vbTab & "where IDCompania=@IDCompania and idproducto=@IDProductoViejo" & vbCrLf
        _Consulta &= vbTab & "END ELSE BEGIN" & vbCrLf
        _Consulta &= vbTab & vbTab & "Update TransDetalleIngreso " & vbCrLf
        _Consulta &= vbTab & vbTab & "SET idproducto=@IDProductoNuevo,CantidadImportada=CantidadImportada*@Conversion, " & vbCrLf
        _Consulta &= vbTab & vbTab & vbTab & "CantidadPedida=CantidadPedida*@Conversion, CantidadRecibida=CantidadRecibida*@Conversion, " & vbCrLf
        _Consulta &= vbTab & vbTab & vbTab & "CantidadAduana=CantidadAduana*@Conversion where IDCompania=@IDCompania and idproducto=@IDProductoViejo" & vbCrLf
        _Consulta &= vbTab & vbTab & "Update DetalleIngreso set idproducto=@IDProductoNuevo,CantidadImportada=CantidadImportada*@Conversion, " & vbCrLf
        _Consulta &= vbTab & vbTab & vbTab & "CantidadPedida=CantidadPedida*@Conversion, CantidadRecibida=CantidadRecibida*@Conversion, " & vbCrLf
        _Consulta &= vbTab & vbTab & vbTab & "CantidadAduana=CantidadAduana*@Conversion where IDCompania=@IDCompania and idproducto=@IDProductoViejo" & vbCrLf
        _Consulta &= vbTab & vbTab & "Update DetalleSalida set idproducto=@IDProductoNuevo,CantidadImportada=CantidadImportada*@Conversion, " & vbCrLf
        _Consulta &= vbTab & vbTab & vbTab & "CantidadRequerida=CantidadRequerida*@Conversion, CantidadAsignada=CantidadAsignada*@Conversion, " & vbCrLf
        _Consulta &= vbTab & vbTab & vbTab & "CantidadSurtida=CantidadSurtida*@Conversion,CantidadCargada=CantidadCargada*@Conversion " & vbCrLf
        _Consulta &= vbTab & vbTab & "where IDCompania=@IDCompania and idproducto=@IDProductoViejo" & vbCrLf
        _Consulta &= vbTab & "END" & vbCrLf
        _Consulta &= vbTab & "" & vbCrLf

        'PasilloSurtido
        _Consulta &= vbTab & "IF @DivOMul=1 " & vbCrLf
        ' Each branch is a single statement, so no BEGIN/END is needed; minimum and reorder levels
        ' are rescaled like stock.
        _Consulta &= vbTab & vbTab & "Update PasilloSurtido set idproducto=@IDProductoNuevo, Minimo=Minimo/@Conversion, Reordenar=Reordenar/@Conversion " & vbCrLf
        _Consulta &= vbTab & vbTab & "where IDCompania=@IDCompania and idproducto=@IDProductoViejo" & vbCrLf
        _Consulta &= vbTab & "ELSE" & vbCrLf
        _Consulta &= vbTab & vbTab & "Update PasilloSurtido set idproducto=@IDProductoNuevo, Minimo=Minimo*@Conversion, Reordenar=Reordenar*@Conversion " & vbCrLf
        _Consulta &= vbTab & vbTab & "where IDCompania=@IDCompania and idproducto=@IDProductoViejo" & vbCrLf
        _Consulta &= vbTab & "" & vbCrLf
        ' These tables only carry the product key, so they are re-keyed without rescaling.
        _Consulta &= vbTab & "Update ConfiguracionProducto set idproducto=@IDProductoNuevo where IDCompania=@IDCompania and idproducto=@IDProductoViejo" & vbCrLf
        _Consulta &= vbTab & "Update ConfiguracionInventario set idproducto=@IDProductoNuevo where IDCompania=@IDCompania and idproducto=@IDProductoViejo" & vbCrLf
        _Consulta &= vbTab & "Update ConfiguracionProductoIngreso set idproducto=@IDProductoNuevo where IDCompania=@IDCompania and idproducto=@IDProductoViejo" & vbCrLf
        _Consulta &= vbTab & "Update InventarioKardex set idproducto=@IDProductoNuevo where IDCompania=@IDCompania and idproducto=@IDProductoViejo" & vbCrLf
        _Consulta &= vbTab & "Update Fila set idproducto=@IDProductoNuevo where IDCompania=@IDCompania and idproducto=@IDProductoViejo" & vbCrLf
        _Consulta &= vbTab & "Update CriterioSurtido set idproducto=@IDProductoNuevo where IDCompania=@IDCompania and idproducto=@IDProductoViejo" & vbCrLf
        _Consulta &= vbTab & "Update CriterioAlmacenaje set idproducto=@IDProductoNuevo where IDCompania=@IDCompania and idproducto=@IDProductoViejo" & vbCrLf
        ' All armadoorigen rows of the old product's Armado entries are removed, then every Armado
        ' row except the one picked by TOP 1 is deleted, leaving one row for the next Update to
        ' re-key with the new pack values. Neither fragment ends with a line break; the next
        ' fragment's leading tab separates the statements.
        _Consulta &= "    delete from armadoorigen where idarmado in(select idarmado from armado where idproducto=@IDProductoViejo)"
        _Consulta &= "    delete from armado where idproducto=@IDProductoViejo and IDArmado not in (select top 1IDArmado from armado where idproducto=@IDProductoViejo)"
        _Consulta &= vbTab & "Update Armado set idproducto=@IDProductoNuevo, UnidadXCaja=@UnidadXCaja, CajaXConjunto=@CajaXConjunto, CamaConjunto=@CamaConjunto where IDCompania=@IDCompania and idproducto=@IDProductoViejo" & vbCrLf
        _Consulta &= "" & vbCrLf
        ' Lots keep their data and only move to the new ID.
        _Consulta &= vbTab & "Update Lote set idproducto=@IDProductoNuevo where IDCompania=@IDCompania and idproducto=@IDProductoViejo" & vbCrLf
        _Consulta &= vbTab & "" & vbCrLf
        'Borrar de conversionproducto y producto
        _Consulta &= vbTab & "delete from ConversionProducto where IDCompania=@IDCompania and idproducto=@IDProductoViejo" & vbCrLf
        _Consulta &= vbTab & "delete from Producto where IDCompania=@IDCompania and idproducto=@IDProductoViejo" & vbCrLf
        _Consulta &= "" & vbCrLf

        ' This literal, selected before COMMIT, is the value _CambiaIDProducto compares against
        ' "EXITO".
        _Consulta &= vbTab & "SELECT 'EXITO'" & vbCrLf
        _Consulta &= vbTab & "COMMIT " & vbCrLf
        _Consulta &= "END TRY" & vbCrLf
        _Consulta &= "BEGIN CATCH " & vbCrLf
        ' On an error the message becomes the first result and the whole record's changes are
        ' rolled back, so a failed record leaves none of its tables changed.
        _Consulta &= vbTab & "SELECT error_message()" & vbCrLf
        _Consulta &= vbTab & "ROLLBACK TRAN" & vbCrLf
        _Consulta &= "END CATCH" & vbCrLf

        Return (_Consulta)
    End Function

End Class

''' <summary>
''' Holds one CSV row after implicit conversion from text; CSV columns 0 to 10 map to these
''' properties in declaration order.
''' </summary>
Public Class CambiaProducto_Class
    Public Property IDCompania As Integer
    Public Property IDProductoViejo As String
    Public Property IDProductoNuevo As String
    Public Property Nombre As String
    Public Property EAN13 As String
    Public Property DUN14 As String
    ''' <summary>
    ''' Declared Double, so a fractional units-per-box value is accepted; it is written into a
    ''' DECIMAL(8,2) variable.
    ''' </summary>
    Public Property UnidadXCaja As Double
    Public Property CajaXConjunto As Long
    Public Property CamaConjunto As Long
    ''' <summary>
    ''' A value of 0 means the factor is unused; after validation exactly one of the two factors is
    ''' non-zero.
    ''' </summary>
    Public Property FactorConversionMultiplica As Double
    Public Property FactorConversionDivide As Double
End Class
