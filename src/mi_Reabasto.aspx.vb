' Web Forms page that creates or deletes restocking tasks for the session's company and the
' warehouse typed in txtIDBodega, or rebuilds that company's picking locations. Page_Load checks
' permissions on every request and fills the company fields on first load. The button handler
' reads the radio list choice and calls one Crea* method, most of which hand the work to
' Resurtido_Class. The dynamic picking path deletes the existing restocking tasks, rewrites
' PasilloSurtido in one SQL transaction and, only if that returns EXITO, creates tasks for all
' products.
Imports System.Data.SqlClient

Public Class mi_Reabasto
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' The handler converts the radio list's selected value with CInt and compares it with these
    ''' numbers, so list values must be 0 to 4; any other value matches no Case and nothing happens.
    ''' </summary>
    Private Enum TipoGeneracionTareas
        Todos = 0
        EnProcesoSurtido = 1
        ParaDocumentoPorFecha = 2
        PorFiltroUbicacion = 3
        GeneraPickingDinamico = 4
    End Enum

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    'NOTA: el Diseñador de Web Forms requiere el siguiente marcador de posición de declaración.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Runs only on the first load; postbacks keep these values through the controls themselves.
    ''' </summary>
    Private Sub InicializaForma()
        txtIDCompania.Text = CStr(Session("Cia"))
        txtNombreCompania.Text = CStr(Session("CiaDesc"))
    End Sub

    ''' <summary>
    ''' Runs on every request, so permission is checked again on each postback; the cookie is
    ''' removed before validation, and only on postback.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Seg As New Seguridad_Class

        If Page.IsPostBack Then
            Seg.EliminaCookie(Page)
        End If

        ' CInt of a missing Session("Rol") gives 0; when validation fails the user is redirected
        ' and the rest of the request is not processed.
        If Not Seg.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 2, 65, 5) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If

        Seg = Nothing
    End Sub

    ''' <summary>
    ''' Both the appSettings key RellenaPS and a numeric warehouse id are required: GetValues
    ''' returns Nothing for a missing key, so GetValue(0) throws, and CLng throws on empty or
    ''' non-numeric text.
    ''' </summary>
    Private Sub CreaTareaParaTodosLosProductos()
        Dim Res As New Resurtido_Class

        Res.RellenaPS = CStr(System.Configuration.ConfigurationSettings.AppSettings.GetValues("RellenaPS").GetValue(0))
        Res.CreaTareasResurtido(CLng(Session("Cia")), CLng(txtIDBodega.Text), Resurtido_Class.CriterioReabasto.TodoPasilloSurtido)

        If Not Res.Err Then
            Common_Class.DisplayMsg(Me, "Crea tareas reabasto", "Se termino de crear las tareas de reabasto para los productos con picking que requieren reabasto", False)
        Else
            Common_Class.DisplayMsg(Me, "Crea tareas reabasto", Res.ErrorStr, False)
        End If

        Res = Nothing
    End Sub

    ''' <summary>
    ''' Builds one T-SQL batch with the company, warehouse and date written in as literals and
    ''' treats the first value it returns as a status. EXITO means the rows were rebuilt; any other
    ''' text is the shortage message or the SQL error and is shown to the user as is.
    ''' </summary>
    Private Sub CreaPickingDinamico()
        Dim Blk As New DBNew_Class
        Dim Query As String
        Dim Status As String

        ' Without a valid date nothing is deleted or inserted, but restocking tasks already
        ' removed by the caller stay removed.
        If IsDate(txtFechaInicial.Text) Then
            Query = "  BEGIN TRY" & vbCrLf
            Query &= " BEGIN TRAN" & vbCrLf
            Query &= " 	DECLARE @IDCompania INT, @IDBodega INT, @IDProducto VARCHAR(1000),@FechaInicio VARCHAR(10)" & vbCrLf
            Query &= " 	DECLARE @IDDocumentoSalida VARCHAR(1000), @IDDetalleSalida INT, @IDSubDetalleSalida INT" & vbCrLf
            Query &= " 	DECLARE @CantidadRequerida DECIMAL(16,2), @Cantidad DECIMAL(16,2),@Armado DECIMAL(16,2)" & vbCrLf
            Query &= " 	DECLARE @IDUbicacion INT, @i INT, @nUbicaciones INT, @nProductos INT" & vbCrLf
            Query &= " " & vbCrLf
            Query &= " 	SELECT @i=1,@Cantidad=0,@Armado=0" & vbCrLf
            ' The date is sent as a yyyyMMdd-style string and compared with DS.FechaInicio, so
            ' only documents whose start date matches it are counted.
            Query &= " 	SELECT @IDCompania=" & CLng(Session("Cia")) & ",@IDBodega=" & CLng(txtIDBodega.Text) & ",@FechaInicio='" & FormatoYYYYMMDD(CDate(txtFechaInicial.Text)) & "'" & vbCrLf
            Query &= " " & vbCrLf
            ' This counts usable picking locations (use 2, state 1) not held in PasilloSurtido by
            ' another company. If there are fewer than the distinct products in that date's orders,
            ' the batch returns a message and changes nothing.
            Query &= " 	SELECT @nUbicaciones=COUNT(IDUbicacion) " & vbCrLf
            Query &= " 	FROM Ubicacion(NOLOCK)" & vbCrLf
            Query &= " 	WHERE IDUsoUbicacion=2 AND IDEstadoUbicacion=1 AND IDBodega=@IDBodega" & vbCrLf
            Query &= " 		AND IDUbicacion NOT IN (SELECT IDUbicacion FROM PasilloSurtido WHERE IDBodega=@IDBodega AND IDCompania<>@IDCompania)" & vbCrLf
            Query &= " " & vbCrLf
            ' Each product counts once however many documents or lines ask for it, which matches
            ' the one location per product handed out below.
            Query &= " 	SELECT @nProductos=COUNT(DISTINCT DtS.IDPRODUCTO)" & vbCrLf
            Query &= " 	FROM DocumentoSalida DS(NOLOCK)" & vbCrLf
            Query &= " 		INNER JOIN DetalleSalida DtS(NOLOCK)ON DS.IDCompania=DtS.IDCompania AND DS.IDDocumentoSalida=DtS.IDDocumentoSalida" & vbCrLf
            Query &= " 	WHERE DS.IDCompania=@IDCompania AND DS.IDBodega=@IDBodega AND DS.FechaInicio=@FechaInicio" & vbCrLf
            Query &= " 	" & vbCrLf
            Query &= " 	IF @nUbicaciones<@nProductos BEGIN" & vbCrLf
            Query &= " 		SELECT 'No existen ubicaciones suficientes para el picking dinamico'" & vbCrLf
            Query &= " 	END ELSE BEGIN" & vbCrLf
            ' Only this company's rows in the warehouse are removed, which frees its locations for
            ' reuse. Because this runs inside the transaction, an error later in the loop restores
            ' them.
            Query &= " 		DELETE FROM PasilloSurtido WHERE IDBodega=@IDBodega AND IDCompania=@IDCompania" & vbCrLf
            Query &= " 			" & vbCrLf
            Query &= " 		DECLARE Producto_Cursor CURSOR " & vbCrLf
            Query &= " 		FOR" & vbCrLf
            Query &= " 			SELECT DtS.IDProducto" & vbCrLf
            Query &= " 			FROM DocumentoSalida DS(NOLOCK)" & vbCrLf
            Query &= " 				INNER JOIN DetalleSalida DtS(NOLOCK)ON DS.IDCompania=DtS.IDCompania AND DS.IDDocumentoSalida=DtS.IDDocumentoSalida" & vbCrLf
            Query &= " 			WHERE DS.IDCompania=@IDCompania AND DS.IDBodega=@IDBodega AND DS.FechaInicio=@FechaInicio" & vbCrLf
            Query &= " 			GROUP BY DtS.IDProducto" & vbCrLf
            Query &= " 		OPEN Producto_Cursor" & vbCrLf
            Query &= " 			FETCH NEXT FROM Producto_Cursor INTO @IDProducto" & vbCrLf
            Query &= " 			WHILE @@FETCH_STATUS = 0" & vbCrLf
            Query &= " 				BEGIN" & vbCrLf
            Query &= " 					SET @Armado=0" & vbCrLf
            ' @Armado becomes the largest CajaXConjunto*UnidadXCaja for the product. It is reset
            ' first so a product with no Conjunto row gets 0, and the % below then raises a
            ' divide-by-zero error that the CATCH block returns as the status.
            Query &= " 					SELECT TOP 1 @Armado=CajaXConjunto*UnidadXCaja " & vbCrLf
            Query &= " 					FROM Conjunto(NOLOCK)" & vbCrLf
            Query &= " 					WHERE IDCompania=@IDCompania AND IDBodega=@IDBodega AND IDProducto=@IDProducto" & vbCrLf
            Query &= " 					GROUP BY CajaXConjunto,UnidadXCaja" & vbCrLf
            Query &= " 					ORDER BY MAX(CajaXConjunto*UnidadXCaja)DESC" & vbCrLf
            Query &= " 				" & vbCrLf
            Query &= " 					DECLARE Detalle_Cursor CURSOR " & vbCrLf
            Query &= " 					FOR" & vbCrLf
            Query &= " 						SELECT DS.IDDocumentoSalida,DtS.IDDetalleSalida,DtS.IDSubDetalleSalida,DtS.CantidadRequerida" & vbCrLf
            Query &= " 						FROM DocumentoSalida DS(NOLOCK)" & vbCrLf
            Query &= " 							INNER JOIN DetalleSalida DtS(NOLOCK)ON DS.IDCompania=DtS.IDCompania AND DS.IDDocumentoSalida=DtS.IDDocumentoSalida" & vbCrLf
            Query &= " 						WHERE DS.IDCompania=@IDCompania AND DS.IDBodega=@IDBodega AND DS.FechaInicio=@FechaInicio AND DtS.IDProducto=@IDProducto" & vbCrLf
            Query &= " 					OPEN Detalle_Cursor" & vbCrLf
            Query &= " 						FETCH NEXT FROM Detalle_Cursor INTO @IDDocumentoSalida,@IDDetalleSalida,@IDSubDetalleSalida,@CantidadRequerida" & vbCrLf
            Query &= " 						WHILE @@FETCH_STATUS = 0" & vbCrLf
            Query &= " 							BEGIN" & vbCrLf
            Query &= " 								" & vbCrLf
            ' Adds only the units each line needs beyond whole sets. Example: with @Armado 12 and
            ' lines of 30 and 8, it adds 30%12=6 and 8%12=8, so @Cantidad is 14.
            Query &= " 								SET @Cantidad=@Cantidad+(@CantidadRequerida%@Armado)" & vbCrLf
            Query &= " 								" & vbCrLf
            Query &= " 								FETCH NEXT FROM Detalle_Cursor INTO @IDDocumentoSalida,@IDDetalleSalida,@IDSubDetalleSalida,@CantidadRequerida" & vbCrLf
            Query &= " 							END" & vbCrLf
            Query &= " 					CLOSE Detalle_Cursor" & vbCrLf
            Query &= " 					DEALLOCATE Detalle_Cursor " & vbCrLf
            Query &= " 				" & vbCrLf
            ' A product whose lines are all exact multiples of a set leaves @Cantidad at 0 and
            ' gets no picking location.
            Query &= " 					IF @Cantidad>0 BEGIN " & vbCrLf
            ' Skips locations held by any company, including rows inserted earlier in this loop,
            ' so each product gets a different location. There is no ORDER BY, so which free
            ' location is chosen is not fixed.
            Query &= " 						SELECT @IDUbicacion=IDUbicacion FROM Ubicacion(NOLOCK)" & vbCrLf
            Query &= " 						WHERE IDUsoUbicacion=2 AND IDEstadoUbicacion=1 AND IDBodega=@IDBodega" & vbCrLf
            Query &= " 							AND IDUbicacion NOT IN (SELECT IDUbicacion FROM PasilloSurtido WHERE IDBodega=@IDBodega)" & vbCrLf
            Query &= " 						" & vbCrLf
            Query &= " 						INSERT INTO PasilloSurtido(IDBodega,IDUbicacion,IDCompania,IDProducto,IDTipoReposicion," & vbCrLf
            Query &= " 							Minimo,Reordenar,Prioridad,DisponibleSurtido)" & vbCrLf
            ' Reordenar rounds the loose units up to whole sets: for 14 units and @Armado 12,
            ' CEILING(14/12)=2 gives 24. Prioridad numbers the products 1, 2, 3 in cursor order.
            Query &= " 						VALUES(@IDBodega,@IDUbicacion,@IDCompania,@IDProducto,2,1,(CEILING(@Cantidad/@Armado)*@Armado),@i,'SI')" & vbCrLf
            Query &= " 						" & vbCrLf
            Query &= " 						SET @i=@i+1" & vbCrLf
            Query &= " 					END" & vbCrLf
            ' @Cantidad accumulates across detail rows, so it must return to zero before the next
            ' product.
            Query &= " 					SET @Cantidad=0" & vbCrLf
            Query &= " 					" & vbCrLf
            Query &= " 					FETCH NEXT FROM Producto_Cursor INTO @IDProducto" & vbCrLf
            Query &= " 				END" & vbCrLf
            Query &= " 		CLOSE Producto_Cursor" & vbCrLf
            Query &= " 		DEALLOCATE Producto_Cursor " & vbCrLf
            Query &= " 		" & vbCrLf
            Query &= " 		SELECT 'EXITO'" & vbCrLf
            Query &= " 	END" & vbCrLf
            ' Reached in both branches; in the shortage branch nothing was changed, so the commit
            ' has nothing to save.
            Query &= " 	COMMIT " & vbCrLf
            Query &= " END TRY" & vbCrLf
            ' error_message is selected before the rollback so that it becomes the first value
            ' read back and is shown as the status.
            Query &= " BEGIN CATCH " & vbCrLf
            Query &= " 	    SELECT error_message()" & vbCrLf
            Query &= " 	    ROLLBACK TRAN" & vbCrLf
            Query &= " END CATCH" & vbCrLf
            Status = Blk.ObtienePrimerDato(Query)
            If Status = "EXITO" Then
                CreaTareaParaTodosLosProductos()
            Else
                Common_Class.DisplayMsg(Me, "Crea picking dinamico", Status, False)
            End If
        Else
            Common_Class.DisplayMsg(Me, "Crea picking dinamico", "Debe seleccionar la fecha documento.", False)
        End If

        Blk = Nothing
    End Sub

    ''' <summary>
    ''' Same flow as CreaTareaParaTodosLosProductos but with the PasilloParaSurtidoActual criterion,
    ''' and errors go through DisplayError instead of a titled message.
    ''' </summary>
    Private Sub CreaTareasParaProductosEnProcesoDeSurtido()
        Dim Res As New Resurtido_Class

        Res.RellenaPS = CStr(System.Configuration.ConfigurationSettings.AppSettings.GetValues("RellenaPS").GetValue(0))
        Res.CreaTareasResurtido(CLng(Session("Cia")), CLng(txtIDBodega.Text), Resurtido_Class.CriterioReabasto.PasilloParaSurtidoActual)

        If Not Res.Err Then
            Common_Class.DisplayMsg(Me, "Crea tareas reabasto para surtido", "Se termino de crear las tareas de reabasto para surtido actual", False)
        Else
            Common_Class.DisplayError(Me, Res.ErrorStr, False)
        End If
    End Sub

    ''' <summary>
    ''' Calls no Resurtido_Class method; this option only shows a message.
    ''' </summary>
    Private Sub CreaTareaParaFiltrosUbicacion()
        Common_Class.DisplayMsg(Me, "Elimina tareas de reabasto", "Se eliminaron las tareas de reabasto para pasillo se surtido", False)
    End Sub

    Private Sub CreaTareasParaDocumentosDeSalidaPorFecha()
        Dim Res As New Resurtido_Class
        Dim Fecha As Date

        ' VB compares a string with Nothing as with an empty string, so an empty date box takes
        ' the else branch.
        If txtFechaInicial.Text <> Nothing Then
            If ValidaFecha(txtFechaInicial.Text.Trim) Then
                Fecha = ConvierteFecha(txtFechaInicial.Text.Trim)
                Res.RellenaPS = CStr(System.Configuration.ConfigurationSettings.AppSettings.GetValues("RellenaPS").GetValue(0))
                ' This overload takes the parsed date instead of a criterion, so tasks are
                ' filtered by that document date.
                Res.CreaTareasResurtido(CLng(Session("Cia")), CLng(txtIDBodega.Text), Fecha)
                If Not Res.Err Then
                    Common_Class.DisplayMsg(Me, "Crea tareas reabasto para surtido", "Se termino de crear las tareas de reabasto para surtido actual", False)
                Else
                    Common_Class.DisplayError(Me, Res.ErrorStr, False)
                End If
            Else
                Common_Class.DisplayError(Me, "El formato de la fecha es incorrecto", False)
            End If
        Else
            Common_Class.DisplayError(Me, "No se ha indicado la fecha para el filtro de la generación de tareas", False)
        End If

        Res = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            InicializaForma()
        End If
    End Sub

    ''' <summary>
    ''' Works on whatever the warehouse box holds at click time; every branch except
    ''' PorFiltroUbicacion converts it with CLng.
    ''' </summary>
    Private Sub cmdGeneraTareas_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGeneraTareas.ServerClick
        Dim Tipo As Integer

        Tipo = CInt(rblTipoGeneracionTareas.SelectedValue)

        Select Case Tipo
            Case TipoGeneracionTareas.Todos
                CreaTareaParaTodosLosProductos()
            Case TipoGeneracionTareas.EnProcesoSurtido
                CreaTareasParaProductosEnProcesoDeSurtido()
            Case TipoGeneracionTareas.ParaDocumentoPorFecha
                CreaTareasParaDocumentosDeSalidaPorFecha()
            Case TipoGeneracionTareas.PorFiltroUbicacion
                CreaTareaParaFiltrosUbicacion()
            Case TipoGeneracionTareas.GeneraPickingDinamico
                ' Existing restocking tasks are deleted before PasilloSurtido is rebuilt; if the
                ' deletion fails, CreaPickingDinamico is not called and the picking locations stay
                ' as they were.
                Dim Res As New Resurtido_Class
                Res.EliminaTareasReabasto(CLng(Session("Cia")), CLng(txtIDBodega.Text))
                If Not Res.Err Then
                    CreaPickingDinamico()
                Else
                    Common_Class.DisplayError(Me, Res.ErrorStr, False)
                End If
                Res = Nothing
        End Select
    End Sub

    ''' <summary>
    ''' Removes the restocking tasks for the session company in the entered warehouse and reports
    ''' success or the class's error text.
    ''' </summary>
    Private Sub cmdEliminaTareasResurtido_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdEliminaTareasResurtido.ServerClick
        Dim Res As New Resurtido_Class

        Res.EliminaTareasReabasto(CLng(Session("Cia")), CLng(txtIDBodega.Text))

        If Res.Err Then
            Common_Class.DisplayError(Me, Res.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina tareas de reabasto", "Se eliminaron las tareas de reabasto para pasillo se surtido", False)
        End If

        Res = Nothing
    End Sub
End Class
