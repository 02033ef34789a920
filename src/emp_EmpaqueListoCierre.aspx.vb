' Lists packed supply records for the signed-in user's warehouse and company that are ready to be
' closed, and lets the user mark checked rows as closed. Page_Load checks the session role and, on
' first request only, fills the warehouse and company boxes. The filter button and the close
' button both rebuild the grid through refreshGrid, which runs the query in EmpaquesListoCierre.
' Each database call stores its outcome in _Err and _ErrorStr, and the caller reads these right
' after the call, so no other database call may run in between. The warehouse in the SQL is always
' rechecked against the user's warehouse list through BodegaUsuario.
Imports Microsoft.VisualBasic.DateAndTime
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class emp_EmpaqueListoCierre
    Inherits System.Web.UI.Page

    Private CampoOrdena As String
    Private TipoOrdena As String
    ''' <summary>
    ''' Late-bound command object, passed to the data layer only when _EsTransaccion is True.
    ''' </summary>
    Private Comando
    ''' <summary>
    ''' Starts False and is never set here, so each query and update runs through the overloads that
    ''' take no command.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _Err As Boolean
    Private _ErrorStr As String

    Private Sub ValidaPermisosListoCierre()
        ' A missing role redirects to the invalid-access page; Response.Redirect ends the request,
        ' so Page_Load does not go on.
        If (Session("Rol") = Nothing) Then Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ValidaPermisosListoCierre()
        ' On postbacks the text boxes keep the values filled here, so the warehouse is not
        ' reloaded.
        If Not Page.IsPostBack Then
            _usuarioBodega()

            lblUsuario.Text = User.Identity.Name
            InicializaFormaListoCierre()
        End If
    End Sub

    Private Sub InicializaFormaListoCierre()

        txtIDCompania.Text = Session("Cia")
        txtNombreCompania.Text = Session("CiaDesc")

    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        Call refreshGrid()

    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType

            Case ListItemType.Footer
                ' The footer is bound after every item, so Items.Count is the full row count at
                ' this point.
                e.Item.Cells(0).Text = "Registros: " + DGDatos.Items.Count.ToString()

        End Select
    End Sub

    Private Function TextoSQL(ByVal valor As String) As String
        ' Doubles single quotes so a value stays inside a SQL string literal; for example O'Neil
        ' becomes O''Neil.
        Return Replace(valor, "'", "''")
    End Function

    ''' <summary>
    ''' Returns the typed warehouse id only if it is one of the user's warehouses, and an empty
    ''' string otherwise.
    ''' </summary>
    Private Function BodegaUsuario() As String
        Dim dsResults As DataSet
        Dim objUsuarioBodegaCompania As New UsuarioBodegaCompania_Class()
        Dim strIDBodega As String = NumeroSQL(Trim(txtIDBodega.Text))
        Dim strResultado As String = ""

        objUsuarioBodegaCompania.IDUsuario = User.Identity.Name
        dsResults = objUsuarioBodegaCompania.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)

        If Not objUsuarioBodegaCompania.Err AndAlso Not dsResults Is Nothing AndAlso strIDBodega <> "NULL" Then
            For Each fila As DataRow In dsResults.Tables(0).Rows
                ' Both sides are normalized through NumeroSQL, so a stored 05 matches a typed 5.
                If NumeroSQL(Trim(Convert.ToString(fila.Item("IDBodega")))) = strIDBodega Then
                    strResultado = strIDBodega
                    Exit For
                End If
            Next
        End If

        If Not dsResults Is Nothing Then
            dsResults.Dispose()
            dsResults = Nothing
        End If

        Return strResultado
    End Function

    ''' <summary>
    ''' Turns a value into a SQL integer literal; " 007 " becomes "7", while "", "abc" or an
    ''' out-of-range number becomes NULL.
    ''' </summary>
    Private Function NumeroSQL(ByVal valor As String) As String
        Dim numero As Long

        If Long.TryParse(valor, numero) Then
            Return numero.ToString()
        End If
        Return "NULL"
    End Function

    Private Function EmpaquesListoCierre() As DataSet
        Dim strOpcion As Object
        Dim strSQL As String
        Dim dsRegistros As DataSet

        strOpcion = TipoDB("strConnSQL")

        strSQL = "  select R.IDEmbarque,EtiquetaMaestra,IDDocumentoSalida,IDDetalleSalida,R.IDProducto,Nombre,CantidadSurtida,EE.Peso,IDAnden"
        strSQL += "  " & _
                  " from registrosurtido R inner join Producto p on R.IDProducto=P.IDProducto inner join EtiquetaEmpaque EE on R.EtiquetaMaestra=EE.EtiquetaEmpaque "
        ' Only rows in states 3 or 4 whose master label has a recorded weight are listed. If
        ' BodegaUsuario returns an empty string, the condition becomes R.IDBodega=NULL, which
        ' matches no rows.
        strSQL += " " & _
                  " where IDEstadoRegistroSurtido in (3,4) and EtiquetaMaestra in(select EtiquetaEmpaque from EtiquetaEmpaque where Peso is not null) and R.IDBodega=" & NumeroSQL(BodegaUsuario()) & " and R.IDCompania=" & NumeroSQL(Trim(CStr(Session("Cia"))))

        ' A sort field or direction that is Nothing or empty falls back to ordering by document,
        ' line, product and quantity.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL += " " & _
                      " ORDER BY IDDocumentoSalida,IDDetalleSalida,R.IDProducto,CantidadSurtida"
        Else
            strSQL += " " & _
                      "ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion Then
            ' TipoDB returns an Object, so SeleccionaDB, Err and ErrorStr are resolved at run
            ' time.
            dsRegistros = strOpcion.SeleccionaDB(strSQL, "RegistroSurtido", Comando)
        Else
            dsRegistros = strOpcion.SeleccionaDB(strSQL, "RegistroSurtido")
        End If

        _Err = strOpcion.Err
        _ErrorStr = strOpcion.ErrorStr

        Return dsRegistros

    End Function

    Private Sub refreshGrid()
        Dim objRegistroSurtido As New RegistroSurtido_Class()
        Dim dsRegistros As DataSet

        dsRegistros = EmpaquesListoCierre()

        ' On error the grid keeps its previous binding; the count check below then clears it if it
        ' is empty.
        If _Err Then
            Call Common_Class.DisplayError(Me, _ErrorStr)
        Else
            Me.DGDatos.DataSource = dsRegistros
            Me.DGDatos.DataBind()
        End If

        If Me.DGDatos.Items.Count < 1 Then
            Me.DGDatos.DataSource = Nothing
            Me.DGDatos.DataBind()
        End If

        If Not dsRegistros Is Nothing Then
            dsRegistros.Dispose()
            dsRegistros = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Preselects the first warehouse assigned to the user; if the user has none, the boxes stay as
    ''' they are.
    ''' </summary>
    Private Function _usuarioBodega() As Boolean
        Dim dsResults As DataSet
        Dim strIDUsuario As String
        Dim objUsuarioBodegaCompania As UsuarioBodegaCompania_Class

        strIDUsuario = User.Identity.Name

        objUsuarioBodegaCompania = New UsuarioBodegaCompania_Class()

        objUsuarioBodegaCompania.IDUsuario = strIDUsuario

        dsResults = objUsuarioBodegaCompania.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)

        If Not objUsuarioBodegaCompania.Err Then
            If dsResults.Tables(0).Rows.Count > 0 Then
                txtIDBodega.Text = dsResults.Tables(0).Rows(0).Item("IDBodega")
                txtNombreBodega.Text = dsResults.Tables(0).Rows(0).Item("Nombre")
            End If
        End If

        ' liberando memoria del dataset
        If Not dsResults Is Nothing Then
            dsResults.Dispose()
            dsResults = Nothing
        End If

    End Function

    ''' <summary>
    ''' Sets one supply record to state 7. The record is matched on every key shown in the grid row,
    ''' plus the user's checked warehouse and the session company.
    ''' </summary>
    Private Sub CerrarEmpaque(ByVal IDDocumentoSalida As String, ByVal IDDetalleSalida As String, _
                             ByVal IDProducto As String, ByVal EtiquetaMaestra As String, _
                               ByVal IDEmbarque As String, ByVal IDAnden As String)
        Dim strOpcion As Object
        Dim strSQL As String

        strOpcion = TipoDB("strConnSQL")

        strSQL = "  update registrosurtido set IDEstadoRegistroSurtido=7 where IDDocumentoSalida='" & _
                   TextoSQL(IDDocumentoSalida) & "'and "

        strSQL += "  IDDetalleSalida=" & NumeroSQL(IDDetalleSalida) & " and IDProducto='" & TextoSQL(IDProducto) & "' and EtiquetaMaestra='" & _
                  TextoSQL(EtiquetaMaestra) & "' and "

        ' A non-numeric IDAnden turns into IDAnden=NULL, so the update touches no rows and does
        ' not raise an error.
        strSQL += " IDEmbarque='" & TextoSQL(IDEmbarque) & "' and IDAnden=" & NumeroSQL(IDAnden) & " and IDBodega=" & NumeroSQL(BodegaUsuario()) & " and IDCompania=" & NumeroSQL(Trim(CStr(Session("Cia"))))

        If _EsTransaccion Then
            strOpcion.EjecutaDB(strSQL, Comando)
        Else
            strOpcion.EjecutaDB(strSQL)
        End If

        _Err = strOpcion.Err
        _ErrorStr = strOpcion.ErrorStr

    End Sub

    Protected Sub btnListoCierre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnListoCierre.Click
        Dim intCounter As Long
        Dim intNumRows As Long
        Dim chkCtrl As System.Web.UI.WebControls.CheckBox
        Dim strIDDocumentoSalida, strIDDetalleSalida, strIDProducto, strIDEmbarque, strIDAnden As String
        Dim recorreGrid As Boolean = False
        Dim grabado As Boolean = True
        Dim EtiquetaMaestra As String

        intNumRows = DGDatos.Items.Count

        ' Checked rows are closed one at a time, in grid order.
        For intCounter = 0 To intNumRows - 1

            ' Takes the checkbox from the last grid column; Controls(1) is the checkbox inside
            ' that template cell.
            chkCtrl = CType(Me.DGDatos.Items(intCounter).Cells(Me.DGDatos.Columns.Count - 1).Controls(1), CheckBox)

            If chkCtrl.Checked Then

                recorreGrid = True

                ' Cell indexes follow the column order of the SELECT: 0 embarque, 1 master label,
                ' 2 document, 3 line, 4 product, 8 anden. Reordering the grid columns or the query
                ' breaks this mapping.
                strIDDocumentoSalida = Me.DGDatos.Items(intCounter).Cells(2).Text()

                strIDDetalleSalida = Me.DGDatos.Items(intCounter).Cells(3).Text()

                strIDProducto = Me.DGDatos.Items(intCounter).Cells(4).Text()

                EtiquetaMaestra = Me.DGDatos.Items(intCounter).Cells(1).Text()
                strIDEmbarque = Me.DGDatos.Items(intCounter).Cells(0).Text()
                strIDAnden = Me.DGDatos.Items(intCounter).Cells(8).Text()

                Call CerrarEmpaque(strIDDocumentoSalida, strIDDetalleSalida, strIDProducto, EtiquetaMaestra, strIDEmbarque, strIDAnden)

                ' Stops at the first failed update; nothing here undoes rows that were already
                ' closed before it.
                If _Err Then
                    grabado = False
                    Exit For
                End If

            End If

        Next
        ' The grid is refreshed in both outcomes, so rows that were closed drop out of states 3
        ' and 4 and leave the list.
        If recorreGrid Then
            If grabado = True Then
                refreshGrid()
                Call Common_Class.DisplayMsg(Me, "Empaque Listo Cierre", "Exito en el proceso de Empaque Listo Cierre")
            Else
                Call Common_Class.DisplayError(Me, _ErrorStr)
                refreshGrid()
            End If
        Else
            Call Common_Class.DisplayMsg(Me, "Empaque Listo Cierre", "Debe seleccionar al menos un documento de salida")
        End If

    End Sub

    Protected Sub chkTodo_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkTodo.CheckedChanged
        Dim intCounter As Integer
        Dim intNumRows As Integer

        If chkTodo.Checked Then
            intNumRows = DGDatos.Items.Count - 1

            For intCounter = 0 To intNumRows
                ' Column 9 is hard-coded here, while btnListoCierre uses the last column; both
                ' refer to the same checkbox column only while the grid has ten columns.
                CType(Me.DGDatos.Items(intCounter).Cells(9).Controls(1), CheckBox).Checked = True
            Next
        Else
            intNumRows = DGDatos.Items.Count - 1

            For intCounter = 0 To intNumRows
                CType(Me.DGDatos.Items(intCounter).Cells(9).Controls(1), CheckBox).Checked = False
            Next
        End If
    End Sub


End Class
