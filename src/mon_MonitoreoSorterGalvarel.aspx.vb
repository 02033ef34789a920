Public Class mon_MonitoreoSorterGalvarel
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    '''<summary>
    '''Control cmdCerrar.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents cmdCerrar As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Control cmdCerrarEmbarque.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents cmdCerrarEmbarque As Global.System.Web.UI.HtmlControls.HtmlInputButton

#End Region

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        If Not Page.IsPostBack Then
            lblTimeStamp.Text = Now.ToString

        End If

        RefreshGrid(Page.Request.QueryString.Get("IDEmbarque"))
    End Sub


    '---------------------------------------------------------
    'Description: Cerrar Sorter 
    '
    'Modification history:
    '
    ' 02/Abr/2010   Creado
    '
    Private Sub cmdCerrarEmbarque_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCerrarEmbarque.ServerClick
        Dim DB As New DBNew_Class
        DGDatos.Visible = True

        Dim msStr As String

        msStr = "UPDATE EMBARQUE " & vbCrLf
        msStr &= "SET IDEstadoInterfaz=5" & vbCrLf
        msStr &= "WHERE IDEmbarque='" & Replace(Page.Request.QueryString.Get("IDEmbarque"), "'", "''") & "'"

        DB.TipoDB = "strConnInterfaz"
        DB.EjecutaQuery(msStr)

        Common_Class.DisplayMsg(Me, "Mensaje", "Sorter cancelado con exito.", False)
        cmdCerrarEmbarque.Visible = False

        RefreshGrid(Page.Request.QueryString.Get("IDEmbarque"))

    End Sub

    Private Sub RefreshGrid(ByRef _IDEmbarque As String)
    
        Dim DB As New DBNew_Class
        DGDatos.Visible = True

        Dim msStr As String

        msStr = "SELECT FechaHora,IDEmbarque,PrioridadEmbarque,IDAnden,CodigoDeBarras,CantidadRequerida,CantidadSurtida,CantidadSorter,CantidadConfirmada,IDEstadoInterfaz " & vbCrLf
        msStr &= "FROM EMBARQUE(NOLOCK)" & vbCrLf
        msStr &= "WHERE IDEmbarque='" & Replace(_IDEmbarque, "'", "''") & "'"

        DB.TipoDB = "strConnInterfaz"
        DGDatos.DataSource = DB.ObtienConsulta(msStr)
        DGDatos.DataBind()
        DB = Nothing

    End Sub

End Class
