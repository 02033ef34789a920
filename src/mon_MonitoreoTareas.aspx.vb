Option Strict On
Option Explicit On 

Imports System.Data.SqlTypes
Imports System.Data.SqlClient

Public Class mon_MonitoreoTareas
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere el siguiente marcador de posición de declaración.
    'No se debe eliminar ni mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region


    Private Sub refreshGrid()

        'Antes de continuar, desplego los detalles de las tareas que contienen 
        'este producto y creo un Dataset que incluye dichas tareas
        Dim objTar As New Tarea_Class

        'Preparo para imprimir o enviar al Grid
        objTar.CampoOrdena = "T.FechaHora"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = objTar.CampoOrdena

        objTar.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            objTar.CampoOrdena = CStr(ViewState("CampoOrdena"))
            objTar.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        '#2 - Asigna valores del embarque actual
        If txtIDBodega.Text <> Nothing Then objTar.IDBodega = CType(txtIDBodega.Text, Long)
        objTar.IDCompania = CType(txtIDCompania.Text, Long)

        '#3 - Selecciona los datos
        Dim ds As DataSet
        ds = objTar.Selecciona(Tarea_Class.TipoConsulta.MonitoreoTarea)

        If objTar.Err Then
            Common_Class.DisplayError(Me, objTar.ErrorStr, False)
        Else
            DGDatos.DataSource = ds

            Try
                DGDatos.DataBind()
            Catch CurrentPageIndex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If

        objTar = Nothing

        '#5 - Cerrar Dataset 
        If Not (ds Is Nothing) Then
            ds.Dispose()
            ds = Nothing
        End If

    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        'Antes de continuar, desplego los detalles de las tareas que contienen 
        'este producto y creo un Dataset que incluye dichas tareas
        Dim objTar As New Tarea_Class


        'Preparo para imprimir o enviar al Grid
        Select Case _CampoOrdena
            Case "IDTarea"
                objTar.CampoOrdena = "T.IDTarea"
            Case "IDEstadoTarea"
                objTar.CampoOrdena = "T.IDEstadoTarea"
            Case "IDProducto"
                objTar.CampoOrdena = "DTS.IDProducto"
            Case Else
                objTar.CampoOrdena = _CampoOrdena
        End Select

        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            objTar.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            objTar.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = objTar.CampoOrdena
        ViewState("TipoOrdena") = objTar.TipoOrdena


        '#2 - Asigna valores del embarque actual
        If txtIDBodega.Text <> Nothing Then objTar.IDBodega = CType(txtIDBodega.Text, Long)
        objTar.IDCompania = CType(txtIDCompania.Text, Long)

        '#3 - Selecciona los datos
        Dim ds As DataSet
        ds = objTar.Selecciona(Tarea_Class.TipoConsulta.MonitoreoTarea)

        If objTar.Err Then
            Common_Class.DisplayError(Me, objTar.ErrorStr, False)
        Else
            DGDatos.DataSource = ds

            Try
                DGDatos.DataBind()
            Catch CurrentPageIndex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If

        objTar = Nothing

        '#5 - Cerrar Dataset 
        If Not (ds Is Nothing) Then
            ds.Dispose()
            ds = Nothing
        End If

    End Sub

    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)


        If txtIDBodega.Text <> Nothing Then
            Dim lngIDBodega As Long
            Try
                lngIDBodega = CType(txtIDBodega.Text, Long)
            Catch exBodega As Exception
                Common_Class.DisplayError(Me, "El código de bodega no es válido.", False)
                Exit Sub
            End Try

            txtNombreBodega.Text = Bodega_Class.readIndex(lngIDBodega)
        Else
            txtNombreBodega.Text = Nothing
        End If

        If _CampoOrdena = Nothing Then
            refreshGrid()
        Else
            refreshGrid(_CampoOrdena)
        End If

    End Sub

    Private Sub ValidaPermisos()
        Dim oSeg As New Seguridad_Class

        If Page.IsPostBack Then
            oSeg.EliminaCookie(Page)
        End If

        If Not oSeg.Valida(User.Identity.Name, CType(Session.Item("Rol"), Integer), 1, 4, PermisoID.Show) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        oSeg = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ValidaPermisos()

        If Not Page.IsPostBack Then


            lblUsuario.Text = User.Identity.Name

            ' Obtiene los valores intermedios de la sesión.
            txtIDCompania.Text = CType(Session("Cia"), String)
            txtNombreCompania.Text = CType(Session("CiaDesc"), String)

        End If

    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        AplicaFiltro()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select

    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        AplicaFiltro(e.SortExpression)
    End Sub

End Class
