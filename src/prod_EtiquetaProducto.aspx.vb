Imports System.Web.UI.WebControls

''' <summary>
''' Label printing page: filters products, lists them in a sortable grid and writes a label file for
''' the ticked rows.
''' </summary>
Public Class prod_EtiquetaProducto
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents txtNombreTipo As System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdTipo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdImprimir As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDTipoProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDDivisionProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreDivision As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDGrupoProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreGrupo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDFamiliaProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreFamilia As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDLineaVenta As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreLineaVenta As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdDivision As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdGrupo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdFamilia As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdLinea As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdProducto As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtEtiquetaMaestra As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Loads the grid in the last column sort (the default order until one is chosen), using the
    ''' same filters as the sorting overload.
    ''' </summary>
    Private Sub refreshGrid()
        'Genera el DataGrid con la información de la base de datos
        Dim prod As New Producto_Class
        prod.CampoOrdena = "P.IDCompania, P.IDProducto"
        ' lblSort holds the order string here, so the next header click compares against it and
        ' sorts ascending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = prod.CampoOrdena
        prod.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            prod.CampoOrdena = CStr(ViewState("CampoOrdena"))
            prod.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        'Si se asigna compañía
        prod.IDCompania = CLng(txtIDCompania.Text)
        'Si se agrega Tipo producto
        If txtIDTipoProducto.Text <> Nothing Then prod.IDTipoProducto = CInt(txtIDTipoProducto.Text)
        'Si se agrega División producto
        If txtIDDivisionProducto.Text <> Nothing Then prod.IDDivisionProducto = CInt(txtIDDivisionProducto.Text)
        'Si se asigna Grupo producto
        If txtIDGrupoProducto.Text <> Nothing Then prod.IDGrupoProducto = CInt(txtIDGrupoProducto.Text)
        'Si se asigna Familia producto
        If txtIDFamiliaProducto.Text <> Nothing Then prod.IDFamiliaProducto = CInt(txtIDFamiliaProducto.Text)
        'Si se asigna Criterio venta
        If txtIDLineaVenta.Text <> Nothing Then prod.IDLineaVenta = CInt(txtIDLineaVenta.Text)
        'Si se agrega IDProducto
        If txtIDProducto.Text <> Nothing Then prod.IDProducto = Trim(txtIDProducto.Text)

        Dim Ds As DataSet
        If txtEtiquetaMaestra.Text = Nothing Then
            '-----------------------------------
            'Si se NO pasó el ID de una etiqueta maestra
            '-----------------------------------
            Ds = prod.SeleccionaBuscaGeneral(False)
        Else
            '-----------------------------------
            'Si se pasó la etiqueta maestra
            '-----------------------------------
            prod.Etiqueta = txtEtiquetaMaestra.Text
            Ds = prod.Selecciona(Producto_Class.TipoConsulta.PorEtiquetaMaestraEmpaqueEnRegistroSurtido)
        End If

        ' On error the grid is not rebound and keeps its previous rows.
        If prod.Err Then 'Si hubo error
            Common_Class.DisplayError(Me, prod.ErrorStr, False)
        Else 'Si no hubo error, asigna el origen y despliega la tabla
            DGDatos.DataSource = Ds
            DGDatos.DataBind()
        End If
        prod = Nothing
    End Sub 'refreshGrid

    ''' <summary>
    ''' Loads the grid ordered by a header's sort expression, toggling ascending and descending on
    ''' repeated clicks.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        'Genera el DataGrid con la información de la base de datos
        Dim prod As New Producto_Class
        Dim Ds As DataSet

        Select Case _CampoOrdena
            Case "Nombre" : prod.CampoOrdena = "P.Nombre"
            Case "IDTipoProducto" : prod.CampoOrdena = "P.IDTipoProducto"
            Case "IDLineaVenta" : prod.CampoOrdena = "P.IDLineaVenta"
            Case Else
                ' Only a value equal to some column's SortExpression is appended after "P."; an
                ' empty or unknown value falls back to the default company/product order.
                If EsColumnaOrdenable(_CampoOrdena) Then
                    prod.CampoOrdena = "P." & _CampoOrdena
                Else
                    prod.CampoOrdena = "P.IDCompania, P.IDProducto"
                End If
        End Select

        ' Clicking the same column twice sorts it descending and clears lblSort, so a third click
        ' sorts it ascending again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            prod.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            prod.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = prod.CampoOrdena
        ViewState("TipoOrdena") = prod.TipoOrdena

        'Si se asigna compañía
        prod.IDCompania = CLng(txtIDCompania.Text)
        'Si se agrega Tipo producto
        If txtIDTipoProducto.Text <> Nothing Then prod.IDTipoProducto = CInt(txtIDTipoProducto.Text)
        'Si se agrega División producto
        If txtIDDivisionProducto.Text <> Nothing Then prod.IDDivisionProducto = CInt(txtIDDivisionProducto.Text)
        'Si se asigna Grupo producto
        If txtIDGrupoProducto.Text <> Nothing Then prod.IDGrupoProducto = CInt(txtIDGrupoProducto.Text)
        'Si se asigna Familia producto
        If txtIDFamiliaProducto.Text <> Nothing Then prod.IDFamiliaProducto = CInt(txtIDFamiliaProducto.Text)
        'Si se asigna Criterio venta
        If txtIDLineaVenta.Text <> Nothing Then prod.IDLineaVenta = CInt(txtIDLineaVenta.Text)
        'Si se agrega IDProducto
        If txtIDProducto.Text <> Nothing Then prod.IDProducto = Trim(txtIDProducto.Text)
        If txtEtiquetaMaestra.Text = Nothing Then
            '-----------------------------------
            'Si se NO pasó el ID de una etiqueta maestra
            '-----------------------------------
            Ds = prod.SeleccionaBuscaGeneral(False)
        Else
            '-----------------------------------
            'Si se pasó la etiqueta maestra
            '-----------------------------------
            prod.Etiqueta = txtEtiquetaMaestra.Text
            Ds = prod.Selecciona(Producto_Class.TipoConsulta.PorEtiquetaMaestraEmpaqueEnRegistroSurtido)
        End If


        If prod.Err Then 'Si hubo error
            Common_Class.DisplayError(Me, prod.ErrorStr, False)
        Else 'Si no hubo error, asigna el origen y despliega la tabla
            DGDatos.DataSource = Ds
            DGDatos.DataBind()
        End If
        prod = Nothing
    End Sub 'refreshGrid

    ''' <summary>
    ''' Returns False for an empty value or one that matches no column's sort expression.
    ''' </summary>
    Private Function EsColumnaOrdenable(ByVal _CampoOrdena As String) As Boolean
        'Verifica que el campo corresponda a la expresión de ordenamiento de alguna columna del grid
        If _CampoOrdena = Nothing Then Return False
        For Each Columna As DataGridColumn In DGDatos.Columns
            If Columna.SortExpression = _CampoOrdena Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' The file is named after the user name saved in lblUsuario on the first load, not the current
    ''' identity.
    ''' </summary>
    Private Function GeneraArchivo(ByVal _Extension As String, ByVal _CadenaEtiqueta As String) As Boolean
        Dim EtiquetaObj As New GeneraEtiqueta_Class
        Dim NombreArchivo As String = lblUsuario.Text.Trim
        EtiquetaObj.GeneraArchivo(NombreArchivo, 0, GeneraEtiqueta_Class.TipoEtiqueta.Producto, _Extension, _CadenaEtiqueta, 1)

        If EtiquetaObj.Err Then
            Common_Class.DisplayError(Me, EtiquetaObj.ErrorStr, False)
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Builds the label text for one product into the ByRef arguments. The quantity is passed as a
    ''' Double and converted with CInt, which rounds.
    ''' </summary>
    Private Function ImprimeEtiqueta(ByVal _IDCompania As Long, ByVal _IDProducto As String, ByRef _CadenaEtiqueta As String, ByRef _Extension As String, ByRef _NumEtiquetas As Double) As Boolean
        Dim EtiquetaObj As New GeneraEtiqueta_Class
        ' The warehouse id comes from txtIDBodega; empty or non-numeric text makes CLng raise an
        ' exception.
        EtiquetaObj.Producto(CLng(txtIDBodega.Text), _IDCompania, _IDProducto, _CadenaEtiqueta, _Extension, CInt(_NumEtiquetas))

        If EtiquetaObj.Err Then
            Common_Class.DisplayError(Me, EtiquetaObj.ErrorStr, False)
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Refreshes the display names from the ID boxes (an empty ID clears its name) and then reloads
    ''' the grid.
    ''' </summary>
    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)
        'Asigna nombres de compañía y filtros
        txtNombreCompania.Text = Compania_Class.readIndex(CLng(txtIDCompania.Text))
        If txtIDTipoProducto.Text <> Nothing Then
            txtNombreTipo.Text = TipoProducto_Class.readIndex(CInt(SSi(txtIDTipoProducto.Text, Nothing, txtIDTipoProducto.Text)))
        Else
            txtNombreTipo.Text = Nothing
        End If
        If txtIDDivisionProducto.Text <> Nothing Then
            txtNombreDivision.Text = EntidadABC_Class.readIndex(CInt(SSi(txtIDDivisionProducto.Text, Nothing, txtIDDivisionProducto.Text)), EntidadABC_Class.Entidad.DivisionProducto)
        Else
            txtNombreDivision.Text = Nothing
        End If
        If txtIDGrupoProducto.Text <> Nothing Then
            txtNombreGrupo.Text = EntidadABC_Class.readIndex(CInt(SSi(txtIDGrupoProducto.Text, Nothing, txtIDGrupoProducto.Text)), EntidadABC_Class.Entidad.GrupoProducto)
        Else
            txtNombreGrupo.Text = Nothing
        End If
        If txtIDFamiliaProducto.Text <> Nothing Then
            txtNombreFamilia.Text = EntidadABC_Class.readIndex(CInt(SSi(txtIDFamiliaProducto.Text, Nothing, txtIDFamiliaProducto.Text)), EntidadABC_Class.Entidad.FamiliaProducto)
        Else
            txtNombreFamilia.Text = Nothing
        End If
        If txtIDLineaVenta.Text <> Nothing Then
            txtNombreLineaVenta.Text = EntidadABC_Class.readIndex(CInt(SSi(txtIDLineaVenta.Text, Nothing, txtIDLineaVenta.Text)), EntidadABC_Class.Entidad.LineaVenta)
        Else
            txtNombreLineaVenta.Text = Nothing
        End If
        If txtIDProducto.Text <> Nothing Then
            txtNombreProducto.Text = Producto_Class.readIndex(CLng(txtIDCompania.Text), txtIDProducto.Text.Trim)
        Else
            txtNombreProducto.Text = Nothing
        End If

        ' Without a sort field the grid keeps the last column sort.
        If _CampoOrdena = Nothing Then
            refreshGrid()
        Else
            refreshGrid(_CampoOrdena)
        End If
    End Sub

    Private Sub ValidaPermisos()
        Dim Sec As New Seguridad_Class
        ' On every postback the cookie is removed before permissions are checked again.
        If Page.IsPostBack Then Sec.EliminaCookie(Page)
        '5 es el código de escritura
        If Not Sec.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 218, 5) Then 'El usuario no tiene permiso de consulta
            ' Response.Redirect ends the request here, so the lines after it do not run for a
            ' denied user.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If
        Sec = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        ' The permission check runs on every request, including postbacks, before anything else.
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            ' Company values come from the session only on the first load; later posts keep the
            ' box contents.
            txtIDCompania.Text = CStr(Session("Cia"))
            txtNombreCompania.Text = CStr(Session("CiaDesc"))
        End If
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        AplicaFiltro()
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        ' Sorting goes through AplicaFiltro, so the filter names are read again from the ID boxes
        ' too.
        AplicaFiltro(e.SortExpression)
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer 'Actualiza footer para que muestre el número de registros
                e.Item.Cells(2).Text = "Registros:"
                ' The footer is bound after all data rows, so Items.Count is the number of rows
                ' shown.
                e.Item.Cells(3).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

    Private Sub cmdImprimir_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImprimir.ServerClick
        Dim Tot, i As Long
        Dim TXT As TextBox
        Dim IDProducto, CadenaEtiqueta, Extension As String
        Dim IDCompania As Long
        Dim CantEtiquetas As Integer
        Dim Cont As Boolean
        Dim ImpresionOK As Boolean

        Tot = DGDatos.Items.Count
        Cont = False
        ImpresionOK = True

        'Recorre todo el grid
        For i = 0 To Tot - 1
            'Si está seleccionado el producto
            If CType(DGDatos.Items(i).Cells(DGDatos.Columns.Count - 1).Controls.Item(1), CheckBox).Checked Then
                TXT = CType(DGDatos.Items.Item(i).FindControl("txtGrid"), TextBox)
                ' An empty quantity becomes 0. Text that is not numeric makes CInt raise an
                ' exception.
                CantEtiquetas = CInt(IIf(TXT.Text = Nothing, 0, TXT.Text))

                Cont = True
                IDCompania = CLng(DGDatos.Items(i).Cells(0).Text)
                IDProducto = DGDatos.Items(i).Cells(2).Text
                ' The same CadenaEtiqueta and Extension variables go by reference to every ticked
                ' row, and only their values after the loop reach GeneraArchivo. The first failing
                ' row stops the loop, and no file is generated.
                If Not ImprimeEtiqueta(IDCompania, IDProducto, CadenaEtiqueta, Extension, CantEtiquetas) Then
                    ImpresionOK = False
                    Exit For
                End If
            End If
        Next

        ' Cont is set by any ticked row, even one with quantity 0.
        If Cont Then
            If ImpresionOK Then
                ImpresionOK = GeneraArchivo(Extension, CadenaEtiqueta)
                If ImpresionOK Then
                    ' Rebinding recreates the rows, so ticks and quantities are cleared. The last column
                    ' sort is kept.
                    AplicaFiltro()
                    Common_Class.DisplayMsg(Me, "Etiqueta de producto", "Impresión completada con exito", False)
                End If
            End If
        Else
            Common_Class.DisplayMsg(Me, "Etiqueta de producto", "Seleccionar al menos un producto", False)
        End If
    End Sub

End Class
