' Looks up CargaEmbarque records for the IDBodega and IDDestino entered on the page and shows them
' in one of two grids. The current grid lists rows with IDEstadoCarga=1, and the user can edit
' their priority there. The historical grid lists rows with IDEstadoCarga=2 inside a date range.
' cmdAceptar chooses the query from the radio list. cmdModificar writes every edited priority
' back, then reloads. RefresGrid stores the IDBodega it queried in ViewState so the update targets
' the rows actually shown, even if the text box was changed afterwards.
Imports System.Web.UI.WebControls
Public Class sld_CargaEmbarque
    Inherits System.Web.UI.Page
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load


        'Put user code to initialize the page here
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
        End If

    End Sub



    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick

        ' Only "Vigente" selects the current view; any other value, including no selection, runs
        ' the historical query.
        If rblOpcionConsulta.SelectedValue = "Vigente" Then
            RefresGrid()
        Else
            RefresGridHistorico()
        End If

    End Sub

    Private Sub cmdModificar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdModificar.ServerClick
        Dim dbC As New DBNew_Class
        Dim datos1 As TextBox
        Dim cont As Long
        Dim SQLQuery As String
        Dim rows As Long
        ' Set only by RefresGrid; if the grid was never loaded, CStr(Nothing) gives an empty
        ' string, IsNumeric fails and no row is updated.
        Dim IDBodegaGrid As String = CStr(ViewState("IDBodegaGrid"))
        rows = Me.DGDatos.Items.Count
        For cont = 0 To rows - 1

            datos1 = Me.DGDatos.Items(cont).Cells(7).Controls(1) '1 es un Textbox
            ' An empty box clears the priority to NULL; non-numeric text skips that row without
            ' any message.
            If (IsNumeric(datos1.Text) Or datos1.Text = Nothing) AndAlso IsNumeric(IDBodegaGrid) Then

                ' CDbl parses with the current culture, but the value is written with the
                ' invariant culture, so the SQL always gets a period as decimal separator; for
                ' example 2.5 becomes "2.5" whatever the server culture.
                SQLQuery = "  UPDATE CargaEmbarque SET Prioridad=" & If(datos1.Text = Nothing, "NULL", CDbl(datos1.Text).ToString(System.Globalization.CultureInfo.InvariantCulture))
                ' Restricting to IDEstadoCarga=1 leaves untouched any row that changed state after
                ' the grid was bound.
                SQLQuery += " WHERE IDEstadoCarga=1 AND IDBodega = " & IDBodegaGrid
                ' Cell 0 holds EtiquetaMaestra, the row key; single quotes are doubled to keep the
                ' literal intact.
                SQLQuery += "    AND EtiquetaMaestra='" & Me.DGDatos.Items(cont).Cells(0).Text.Replace("'", "''") & "'"
                dbC.EjecutaQuery(SQLQuery)

            End If

        Next
        ' Rebinding reorders the rows by the new priorities and refills the text boxes through
        ' RecorreGrid.
        RefresGrid()
        dbC = Nothing

    End Sub
    Private Sub RefresGridHistorico()
        Dim dbC As New DBNew_Class
        Dim Dt As DataSet
        Dim SQLQuery As String
        Dim FechaInicial As String
        Dim FechaFinal As String
        If IsNumeric(Me.txtIDBodega.Text) Then
            If (Me.txtIDDestino.Text <> Nothing) Then
                ' Both dates must parse, otherwise nothing is queried and only the error is shown.
                If IsDate(Me.txtFechaInicial.Text) And IsDate((Me.txtFechaFinal.Text.Trim)) Then
                    FechaInicial = ConvierteFecha(Me.txtFechaInicial.Text.Trim).Year.ToString
                    FechaInicial &= Rellena(ConvierteFecha(Me.txtFechaInicial.Text.Trim).Month.ToString, 2, "0", True)
                    FechaInicial &= Rellena(ConvierteFecha(Me.txtFechaInicial.Text.Trim).Day.ToString, 2, "0", True)
                    ' The final date is moved one day forward and built as a yyyyMMdd string, with
                    ' Rellena padding month and day to two digits (3 becomes 03). BETWEEN then
                    ' covers the whole final day; DateAdd handles month and year rollover.
                    FechaFinal = DateAdd(DateInterval.Day, 1, ConvierteFecha(Me.txtFechaFinal.Text.Trim)).Year.ToString
                    FechaFinal &= Rellena(DateAdd(DateInterval.Day, 1, ConvierteFecha(Me.txtFechaFinal.Text.Trim)).Month.ToString, 2, "0", True)
                    FechaFinal &= Rellena(DateAdd(DateInterval.Day, 1, ConvierteFecha(Me.txtFechaFinal.Text.Trim)).Day.ToString, 2, "0", True)
                    Me.txtNombreDestino.Text = Destino_Class.readIndex(txtIDDestino.Text)
                    Me.txtNombreBodega.Text = Bodega_Class.readIndex(Me.txtIDBodega.Text)
                    SQLQuery = "  SELECT CE.EtiquetaMaestra,U.IDUbicacion,U.IDPasillo,U.IDLado,U.PosX, U.PosY, CE.IDUsuario, CE.FechaHora" & vbNewLine
                    SQLQuery &= " FROM CargaEmbarque CE(NOLOCK)" & vbNewLine
                    SQLQuery &= "    LEFT JOIN Ubicacion U(NOLOCK)ON CE.IDBodega=U.IDBodega AND CE.IDUbicacion=U.IDUbicacion" & vbNewLine
                    ' IDBodega has already passed IsNumeric; quotes are stripped before the value
                    ' is put into the SQL text.
                    SQLQuery &= " WHERE CE.IDBodega=" & Me.txtIDBodega.Text.Replace("'", "").Trim & " "
                    SQLQuery &= "     AND CE.IDDestino='" & Me.txtIDDestino.Text.Replace("'", "").Trim & "' AND CE.IDEstadoCarga=2 " & vbNewLine
                    SQLQuery &= "     AND CE.FechaHora between '" & FechaInicial & "' AND '" & FechaFinal & "'"
                    SQLQuery &= " ORDER BY CE.FechaHora ASC" & vbNewLine

                    Dt = dbC.ObtienConsulta(SQLQuery)
                    Me.DGDatosHistorico.DataSource = Dt
                    Me.DGDatosHistorico.DataBind()
                Else
                    Common_Class.DisplayError(Me, "Error en el formato de fechas", False)
                End If
            Else
                Common_Class.DisplayError(Me, "Debe indicar un IDDestino", False)
            End If
        Else
            Common_Class.DisplayError(Me, "La bodega debe ser numerica", False)
        End If
        dbC = Nothing



    End Sub
    Private Sub RefresGrid()
        Dim dbC As New DBNew_Class
        Dim Dt As DataSet
        Dim SQLQuery As String

        If IsNumeric(Me.txtIDBodega.Text) Then
            If (Me.txtIDDestino.Text <> Nothing) Then
                Me.txtNombreDestino.Text = Destino_Class.readIndex(txtIDDestino.Text)
                Me.txtNombreBodega.Text = Bodega_Class.readIndex(Me.txtIDBodega.Text)
                SQLQuery = "  SELECT CE.EtiquetaMaestra,U.IDUbicacion,U.IDPasillo,U.IDLado,U.PosX, U.PosY, CE.Prioridad,ISNULL(CE.FechaHora,'')FechaHora" & vbNewLine
                SQLQuery &= " FROM CargaEmbarque CE(NOLOCK)" & vbNewLine
                SQLQuery &= "    LEFT JOIN Ubicacion U(NOLOCK)ON CE.IDBodega=U.IDBodega AND CE.IDUbicacion=U.IDUbicacion" & vbNewLine
                SQLQuery &= " WHERE CE.IDBodega=" & Me.txtIDBodega.Text.Replace("'", "").Trim & " "
                SQLQuery &= "     AND CE.IDDestino='" & Me.txtIDDestino.Text.Replace("'", "").Trim & "' AND CE.IDEstadoCarga=1 " & vbNewLine
                ' A NULL priority sorts as 99, so it comes after any priority below 99. Within a
                ' priority, rows with no IDUbicacion sort as tomorrow (last), and a NULL FechaHora
                ' sorts as the current time.
                SQLQuery &= " ORDER BY ISNULL(Prioridad,99) ASC,CASE WHEN CE.IDUbicacion IS NULL THEN DATEADD(DAY,1,GETDATE()) ELSE ISNULL(CE.FechaHora,GETDATE()) END ASC" & vbNewLine

                Dt = dbC.ObtienConsulta(SQLQuery)
                Me.DGDatos.DataSource = Dt

                Me.DGDatos.DataBind()
                ' Saved for cmdModificar, which must update the same IDBodega the grid was loaded
                ' with.
                ViewState("IDBodegaGrid") = Me.txtIDBodega.Text.Replace("'", "").Trim

                ' The text boxes start empty after DataBind, so RecorreGrid copies the priorities
                ' into them.
                If Me.DGDatos.Items.Count > 0 Then
                    RecorreGrid()
                End If
            Else
                Common_Class.DisplayError(Me, "Debe indicar un IDDestino", False)
            End If
        Else
            Common_Class.DisplayError(Me, "La bodega debe ser numerica", False)
        End If
        dbC = Nothing


    End Sub
    Private Sub RecorreGrid()
        Dim datos1 As TextBox
        Dim cont As Long
        For cont = 0 To Me.DGDatos.Items.Count - 1
            datos1 = Me.DGDatos.Items(cont).Cells(7).Controls(1) '1 es un Textbox
            ' Cell 6 is the bound priority column; the DataGrid renders NULL or empty as "&nbsp;".
            ' Clearing it means an untouched NULL priority is saved back as NULL.
            datos1.Text = Me.DGDatos.Items(cont).Cells(6).Text
            If datos1.Text = "&nbsp;" Then datos1.Text = Nothing
        Next
    End Sub
    Private Sub ValidaPermisos()
        Dim seg As New Seguridad_Class

        If Page.IsPostBack Then
            seg.EliminaCookie(Me.Page)
        End If

        ' Redirect ends the response, so the rest of the page lifecycle does not run for a denied
        ' user.
        If Not seg.Valida(User.Identity.Name, Session("Rol"), 1, 1, 7, 5) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If
        seg = Nothing

    End Sub

    Protected Sub rblOpcionConsulta_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rblOpcionConsulta.SelectedIndexChanged
        ' Shows one grid and hides the other, and unbinds the hidden grid so stale rows are not
        ' kept. cmdModificar and the date controls appear only in the mode that uses them.
        If rblOpcionConsulta.SelectedValue = "Vigente" Then
            Me.DGDatos.Visible = True
            Me.cmdModificar.Visible = True
            Me.DGDatosHistorico.Visible = False
            Me.DGDatosHistorico.DataSource = Nothing
            Me.DGDatosHistorico.DataBind()
            Me.lblPeriodo.Visible = False
            Me.txtFechaInicial.Visible = False
            Me.cmdFechaInicio.Visible = False
            Me.lblAl.Visible = False
            Me.txtFechaFinal.Visible = False
            Me.cmdFechaFin.Visible = False

        Else
            Me.DGDatosHistorico.Visible = True
            Me.DGDatos.Visible = False
            Me.cmdModificar.Visible = False
            Me.DGDatos.DataSource = Nothing
            Me.DGDatos.DataBind()
            Me.lblPeriodo.Visible = True
            Me.txtFechaInicial.Visible = True
            Me.cmdFechaInicio.Visible = True
            Me.lblAl.Visible = True
            Me.txtFechaFinal.Visible = True
            Me.cmdFechaFin.Visible = True

        End If
    End Sub

End Class
