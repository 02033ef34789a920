' Shows, for one warehouse and company and an optional date range, how many transactions of each
' type the warehouse had, how many the signed-in user had, and each type's share of the warehouse
' total. On first load it checks permissions, restores the user's last filter for this page and,
' if a warehouse was saved, runs the same check as the filter button. VerificaFiltro validates the
' dates, then AplicaFiltro fills the warehouse name and calls refreshGrid. refreshGrid fills
' warehouse counts, then user counts, then percentages, and finally saves the filter. Each count
' method reports through _Err and _ErrorStr, and the first failure stops the chain and shows its
' message.
Option Strict Off
Option Explicit On

Imports System
Imports System.Drawing.Color

Public Class prod_ProductividadUsuarioConsolidado
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Holds the result of the most recent count method; each one overwrites both fields, so
    ''' refreshGrid must read them straight after each call.
    ''' </summary>
    Private _Err As Boolean
    Private _ErrorStr As String

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    Private Sub EscribeValores()
        ' escribe los valores generales de la pagina
        Dim oVariablesPC As New VariablesPC_Class
        ' Keys combine the user label, the page path and a suffix, matching what ObtieneValores
        ' reads, so the filter comes back on the user's next visit to this page.
        oVariablesPC.Escribe(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString + ".IDBodega", Me.txtIDBodega.Text)
        oVariablesPC.Escribe(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString + ".IDCompania", Me.txtIDCompania.Text)
        oVariablesPC.Escribe(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString + ".FechaInicial", Me.txtFechaInicial.Text)
        oVariablesPC.Escribe(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString + ".FechaFinal", Me.txtFechaFinal.Text)

        ' Err is looked at only after the fourth write.
        If oVariablesPC.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If
    End Sub


    ''' <summary>
    ''' Shares are taken from the warehouse-wide counts, not the user's. For example, 25 receipts
    ''' out of 200 transactions gives 12.5%. With a total of zero the percentage boxes are
    ''' cleared.
    ''' </summary>
    Private Sub Porcentaje()

        Dim totalgeneral As Double
        Dim totalRepasemos As Double
        Dim totalMovtoInterno As Double
        Dim totalsalida As Double
        Dim Base As Double
        Dim porcentajefinal As Double

        Base = 100
        ' With Option Strict Off, the text converts to Double implicitly; refreshGrid runs this
        ' only after the warehouse counts have just been written into these boxes.
        totalgeneral = txtGeneral.Text

        If totalgeneral > 0 Then

            totalRepasemos = txtRecibo.Text
            totalMovtoInterno = txtMovtoInterno.Text
            totalsalida = txtSalida.Text
            porcentajefinal = totalRepasemos / totalgeneral * Base
            ' The overall share is 100% whenever the total is positive.
            txtGeneralP.Text = Math.Round(Base, 2) & "%"
            txtReciboP.Text = Math.Round(porcentajefinal, 2) & "%"

            porcentajefinal = totalMovtoInterno / totalgeneral * Base
            txtMovtoInternoP.Text = Math.Round(porcentajefinal, 2) & "%"

            porcentajefinal = totalsalida / totalgeneral * Base
            txtSalidaP.Text = Math.Round(porcentajefinal, 2) & "%"

        Else
            txtGeneralP.Text = String.Empty
            txtReciboP.Text = String.Empty
            txtMovtoInternoP.Text = String.Empty
            txtSalidaP.Text = String.Empty
        End If
    End Sub

    Private Sub TransConjuntoUsuario()
        Dim oTransConjunto As New TransConjunto_Class
        ' The warehouse and company boxes must hold whole numbers here; AplicaFiltro only gets
        ' this far when a warehouse was entered.
        oTransConjunto.IDBodega = CType(txtIDBodega.Text, Long)
        oTransConjunto.IDCompania = CType(txtIDCompania.Text, Long)

        ' In VB an empty string equals Nothing, so a blank box leaves that bound unset on the
        ' query object.
        If txtFechaInicial.Text <> Nothing Then
            ' The start date is set to 00:00:00 and the end date to 23:59:59, so the whole final
            ' day counts; a single-day filter spans that day's full 24 hours.
            oTransConjunto.FechaHoraInicial = AgregaHoraAFecha(ConvierteFecha(txtFechaInicial.Text.Trim), 0, 0, 0)
        End If
        If txtFechaFinal.Text <> Nothing Then
            oTransConjunto.FechaHoraFinal = AgregaHoraAFecha(ConvierteFecha(txtFechaFinal.Text.Trim), 23, 59, 59)
        End If

        ' Each later count runs only if the earlier ones succeeded, so after a failure the boxes
        ' that follow keep their previous text.
        txtGeneralU.Text = CType(oTransConjunto.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaUsuarioPorIMS), String)
        If Not oTransConjunto.Err Then
            txtReciboU.Text = CType(oTransConjunto.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaUsuarioPorIngreso), String)
            If Not oTransConjunto.Err Then
                txtMovtoInternoU.Text = CType(oTransConjunto.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaUsuarioPorMovtoInterno), String)
                If Not oTransConjunto.Err Then
                    txtSalidaU.Text = CType(oTransConjunto.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaUsuarioPorSalida), String)
                End If
            End If
        End If

        ' Only the error state of the last call attempted is kept, and that is enough because the
        ' chain stops at the first failure.
        If Not oTransConjunto.Err Then
            Me._Err = False
            Me._ErrorStr = Nothing
        Else
            Me._Err = True
            Me._ErrorStr = oTransConjunto.ErrorStr
        End If
        oTransConjunto = Nothing
    End Sub

    Private Sub TransConjuntoTipoTransaccion()
        Dim oTransConjunto As New TransConjunto_Class
        oTransConjunto.IDBodega = CType(txtIDBodega.Text, Long)
        oTransConjunto.IDCompania = CType(txtIDCompania.Text, Long)

        If txtFechaInicial.Text <> Nothing Then
            oTransConjunto.FechaHoraInicial = AgregaHoraAFecha(ConvierteFecha(txtFechaInicial.Text.Trim), 0, 0, 0)
        End If
        If txtFechaFinal.Text <> Nothing Then
            oTransConjunto.FechaHoraFinal = AgregaHoraAFecha(ConvierteFecha(txtFechaFinal.Text.Trim), 23, 59, 59)
        End If

        ' Same steps as TransConjuntoUsuario, but with the warehouse-wide options, and the results
        ' go into the boxes that Porcentaje divides by.
        txtGeneral.Text = CType(oTransConjunto.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaTipoTransaccionIMS), String)
        If Not oTransConjunto.Err Then
            txtRecibo.Text = CType(oTransConjunto.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaTipoTransaccionIngreso), String)
            If Not oTransConjunto.Err Then
                txtMovtoInterno.Text = CType(oTransConjunto.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaTipoTransaccionMovtoInterno), String)
                If Not oTransConjunto.Err Then
                    txtSalida.Text = CType(oTransConjunto.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaTipoTransaccionSalida), String)
                End If
            End If
        End If

        If Not oTransConjunto.Err Then
            Me._Err = False
            Me._ErrorStr = Nothing
        Else
            Me._Err = True
            Me._ErrorStr = oTransConjunto.ErrorStr
        End If
        oTransConjunto = Nothing
    End Sub

    Private Sub refreshGrid()

        ' The order matters: Porcentaje needs the warehouse totals, and the filter is saved only
        ' after both sets of counts succeed, so a failed filter is not restored later.
        TransConjuntoTipoTransaccion()
        If Not Me._Err Then
            TransConjuntoUsuario()
            If Not Me._Err Then
                Porcentaje()
                EscribeValores()
            Else
                Common_Class.DisplayError(Me, Me._ErrorStr, False)
            End If
        Else
            Common_Class.DisplayError(Me, Me._ErrorStr, False)
        End If


    End Sub

    Private Sub AplicaFiltro()
        ' With no warehouse entered, nothing happens and no message is shown.
        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(CType(txtIDBodega.Text, Long))
            refreshGrid()
        End If
    End Sub

    Private Sub VerificaFiltro()
        Dim ValidaFechaIni As Boolean = True
        Dim ValidaFechaFin As Boolean = True

        ' primero verifica que si existen las fechas, tengan buen formato
        If txtFechaInicial.Text = Nothing And txtFechaFinal.Text = Nothing Then
            AplicaFiltro()
        Else
            ' A blank date is not validated; it stays True and simply doesn't limit the range.
            If txtFechaInicial.Text <> Nothing Then
                ValidaFechaIni = ValidaFecha(txtFechaInicial.Text.Trim)
            End If
            If txtFechaFinal.Text <> Nothing Then
                ValidaFechaFin = ValidaFecha(txtFechaFinal.Text.Trim)
            End If
            If ValidaFechaIni Then
                If ValidaFechaFin Then
                    ' ahora verifica que la fecha inicial sea menor o igual que la fecha final
                    Dim fechaInicial As Date = Date.MinValue
                    Dim fechaFinal As Date = Date.MaxValue
                    If txtFechaInicial.Text <> Nothing Then fechaInicial = ConvierteFecha(txtFechaInicial.Text.Trim)
                    If txtFechaFinal.Text <> Nothing Then fechaFinal = ConvierteFecha(txtFechaFinal.Text.Trim)
                    ' Equal dates are allowed, which gives one full day.
                    If fechaInicial <= fechaFinal Then
                        AplicaFiltro()
                    Else
                        Common_Class.DisplayError(Me, "La fecha inicial debe ser menor o igual a la fecha final", False)
                    End If
                Else
                    Common_Class.DisplayError(Me, "El formato de la fecha final es incorrecto", False)
                End If
            Else
                Common_Class.DisplayError(Me, "El formato de la fecha inicial es incorrecto", False)
            End If
        End If
    End Sub

    Private Sub ObtieneValores()
        ' obtiene los valores generales de la pagina

        Dim oVariablesPC As New VariablesPC_Class
        ' The company is not restored here; Inicializa takes it from the session instead.
        Me.txtIDBodega.Text = oVariablesPC.ObtieneValor(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString + ".IDBodega")
        Me.txtFechaInicial.Text = oVariablesPC.ObtieneValor(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString + ".FechaInicial")
        Me.txtFechaFinal.Text = oVariablesPC.ObtieneValor(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString + ".FechaFinal")
        oVariablesPC = Nothing
    End Sub

    Private Sub Inicializa()
        ' The company always comes from the session, not from the saved filter.
        Me.txtIDCompania.Text = Session("Cia")
        Me.txtNombreCompania.Text = Session("CiaDesc")
        ObtieneValores()
        ' The counts are filled automatically only when a warehouse was saved from an earlier
        ' successful filter.
        If Me.txtIDBodega.Text <> Nothing Then
            VerificaFiltro()
        End If
    End Sub

    Private Sub ValidaPermisos()
        Dim oSeguridad As New Seguridad_Class
        If Me.Page.IsPostBack Then
            ' On postbacks the cookie is removed before the permission check runs.
            oSeguridad.EliminaCookie(Me.Page)
        End If
        ' Response.Redirect(url) ends the current response by default, so the rest of the page
        ' does not run for a user who fails the check.
        If Not oSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 4, 48) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        oSeguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Page.IsPostBack Then
            ' lblUsuario is the key used by EscribeValores and ObtieneValores, so it has to be set
            ' before Inicializa runs.
            Me.lblUsuario.Text = User.Identity.Name
            Inicializa()
        End If
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The filter is checked again using whatever is in the boxes now.
        VerificaFiltro()
    End Sub

End Class
