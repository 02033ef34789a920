' A page whose button runs ColaTarea_Class.ConfirmaSalidaConjuntos and writes any failure, whether
' flagged or thrown, to the lbMensajes list as a timestamped line.
Imports System.Web.UI.WebControls

Public Class ifz_ProcesadorManual
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub
    Private Sub EscribeMsgLista(ByVal Lista As ListBox, ByVal sMensaje As String)
        Try
            ' Once the list holds 100 entries it is cleared before adding, so it never exceeds 100
            ' items; the 101st message leaves a list of one.
            If Lista.Items.Count >= 100 Then
                Lista.Items.Clear()
            End If
            Lista.Items.Add(Now.ToString + " " + sMensaje)
            ' Selecting the last item keeps the newest message highlighted.
            Lista.SelectedIndex = Lista.Items.Count - 1
        Catch ex As Exception
        End Try
    End Sub
    Private Sub cmdConfirmaSalidaConjuntos_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdConfirmaSalidaConjuntos.Click
        Dim ColaTarea As New ColaTarea_Class
        Try
            ColaTarea.ConfirmaSalidaConjuntos()
            ' Failures flagged through Err and ErrorStr, and thrown exceptions, reach the message list.
            If ColaTarea.Err Then
                EscribeMsgLista(lbMensajes, "ConfirmaSalidaConjuntos: Error. " + ColaTarea.ErrorStr)
            End If
        Catch ex As Exception
            EscribeMsgLista(lbMensajes, "ConfirmaSalidaConjuntos: Error. " + ex.Message)
        End Try
        ColaTarea = Nothing
    End Sub
End Class
