' Lets a user choose which columns of a named report are visible, keeping one row per user, report
' and column through VistaReporte_Class. On the first request the query string fills text boxes,
' so the values post back with the form. refreshGrid then registers each listed column that has no
' row yet, VistaReporte loads the rows, and RecorreGrid ticks each checkbox from the stored SI/NO
' value. On apply, at least one box must be ticked. Each row is then saved as SI or NO, stopping
' at the first failure, and the grid reloads only if every save succeeded.
Imports System.Web.UI.WebControls

Public Class comm_VistaReporte
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' Saves one row's visibility under the user and report held in the text boxes. It returns
    ''' False after showing the error, so the caller can stop its loop.
    ''' </summary>
    Private Function ModificaVistaReporte(ByVal _Posicion As Integer, ByVal _NombreColumna As String, ByVal _Visible As String) As Boolean
        Dim _VistaReporte As New VistaReporte_Class
        Dim _Resultado As Boolean

        _VistaReporte.IDUsuario = txtIDUsuario.Text.Trim
        _VistaReporte.NombreReporte = txtNombreReporte.Text.Trim
        _VistaReporte.Posicion = _Posicion
        _VistaReporte.NombreColumna = _NombreColumna.Trim
        _VistaReporte.Visible = _Visible
        _VistaReporte.Modifica()
        If _VistaReporte.Err Then
            Common_Class.DisplayError(Me, _VistaReporte.ErrorStr, False)
            _Resultado = False
        Else
            _Resultado = True
        End If
        Return _Resultado
    End Function
    ''' <summary>
    ''' The checkbox is taken as the second control in the last column's cell, and the stored flag
    ''' is the text of the column before it. Only the exact text SI ticks a box; anything else
    ''' clears it.
    ''' </summary>
    Private Sub RecorreGrid()
        Dim _Chk As CheckBox
        Dim _Renglon As Long

        For _Renglon = 0 To DGDatos.Items.Count - 1
            _Chk = CType(DGDatos.Items(_Renglon).Cells(DGDatos.Columns.Count - 1).Controls(1), CheckBox)
            If DGDatos.Items(_Renglon).Cells(DGDatos.Columns.Count - 2).Text = "SI" Then
                _Chk.Checked = True
            Else
                _Chk.Checked = False
            End If
        Next
    End Sub
    ''' <summary>
    ''' Reuses the caller's VistaReporte_Class instance and reloads the rows for the current user
    ''' and report. The checkboxes are set only after DataBind has created the grid items.
    ''' </summary>
    Private Sub VistaReporte(ByVal _VistaReporte As VistaReporte_Class)
        Dim _Vista As DataSet

        _VistaReporte.IDUsuario = txtIDUsuario.Text.Trim
        _VistaReporte.NombreReporte = txtNombreReporte.Text.Trim
        _Vista = _VistaReporte.Selecciona(VistaReporte_Class.TipoConsulta.PorUsuarioReporte)
        If _VistaReporte.Err Then
            Common_Class.DisplayError(Me, _VistaReporte.ErrorStr, False)
        Else
            DGDatos.DataSource = _Vista
            DGDatos.DataBind()
            RecorreGrid() 'Selecciona checks para columnas visibles
        End If
        If Not _Vista Is Nothing Then
            _Vista.Dispose()
            _Vista = Nothing
        End If
    End Sub
    Private Sub refreshGrid()
        Dim _VistaReporte As New VistaReporte_Class
        Dim _Cont As Long
        Dim _NombreColumna As String
        Dim _Posiciones As String
        Dim _Posicion As String

        _VistaReporte.IDUsuario = txtIDUsuario.Text.Trim
        _VistaReporte.NombreReporte = txtNombreReporte.Text.Trim

        ' The two comma lists are read in step, one position and one name per pass; Posiciones 1,2
        ' with NombreColumnas A,B gives (1, A) then (2, B). The loop ends only when the name list
        ' is empty, and CInt throws on an empty or non-numeric position.
        _Posiciones = txtPosiciones.Text
        _NombreColumna = txtNombreColumnas.Text
        Do While _NombreColumna <> vbNullString
            _Posicion = General_Module.ObtieneSubCadena(_Posiciones, ",")
            _VistaReporte.Posicion = CInt(_Posicion)
            _VistaReporte.NombreColumna = General_Module.ObtieneSubCadena(_NombreColumna, ",")
            _VistaReporte.Visible = "SI"
            ' A column that already has a row is skipped, so its saved visibility is not reset to
            ' SI; only new columns are added as visible.
            _Cont = _VistaReporte.CuentaPorCondicion(VistaReporte_Class.OpcionCuenta.CuentaPorLlave)
            If _VistaReporte.Err Then
                Exit Do
            Else
                If _Cont = 0 Then
                    _VistaReporte.Agrega()
                End If
            End If
        Loop
        If _VistaReporte.Err Then
            Common_Class.DisplayError(Me, _VistaReporte.ErrorStr, False)
        Else
            VistaReporte(_VistaReporte)
        End If
        _VistaReporte = Nothing
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Introducir aquí el código de usuario para inicializar la página
        If Not Page.IsPostBack Then
            ' These values are kept in text boxes so that later refreshes and saves still know the
            ' user, the report and the column lists.
            txtIDUsuario.Text = Page.Request.QueryString.Get("IDUsuario")
            txtNombreReporte.Text = Page.Request.QueryString.Get("NombreReporte")
            txtPosiciones.Text = Page.Request.QueryString.Get("Posiciones")
            txtNombreColumnas.Text = Page.Request.QueryString.Get("NombreColumnas")
            refreshGrid()
        End If
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        Dim _NoRenglones As Long
        Dim _Renglon As Long
        Dim _NombreColumna As String
        Dim _Posicion As Integer
        Dim _Chk As CheckBox
        Dim _Visible As String
        Dim _Seleccionado As Boolean
        Dim _Modifica As Boolean

        _Seleccionado = False 'Indica que no se ha seleccionado por lo menos una columna para exportar
        _Modifica = False
        _NoRenglones = DGDatos.Items.Count
        ' This first pass only checks that some box is ticked; nothing is saved when none is.
        For _Renglon = 0 To _NoRenglones - 1
            _Chk = CType(DGDatos.Items(_Renglon).Cells(DGDatos.Columns.Count - 1).Controls(1), CheckBox)
            If _Chk.Checked Then _Seleccionado = True
        Next
        If Not _Seleccionado Then
            Common_Class.DisplayMsg(Me, "Configuración de Reporte", "Seleccionar al menos una columna", False)
            Exit Sub
        End If
        For _Renglon = 0 To _NoRenglones - 1
            ' Position and name come from the rendered text of the first two cells, so those
            ' columns must show the raw key values.
            _Posicion = CInt(DGDatos.Items(_Renglon).Cells(0).Text)
            _NombreColumna = DGDatos.Items(_Renglon).Cells(1).Text
            _Chk = CType(DGDatos.Items(_Renglon).Cells(DGDatos.Columns.Count - 1).Controls(1), CheckBox)
            If _Chk.Checked Then
                _Visible = "SI"
            Else
                _Visible = "NO"
            End If
            _Modifica = ModificaVistaReporte(_Posicion, _NombreColumna, _Visible)
            ' Rows saved before a failing one stay saved, and the remaining rows are not tried.
            If Not _Modifica Then
                Exit For
            End If
        Next

        ' _Modifica is True here only when the last row, and so every row, was saved. refreshGrid
        ' then finds every column already present and reloads the grid with the new flags.
        If _Modifica Then
            refreshGrid()
            Common_Class.DisplayMsg(Me, "Configuración de Reporte", "Configuración de reporte completado con exito", False)
        End If
    End Sub

End Class
