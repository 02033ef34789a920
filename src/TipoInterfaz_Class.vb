' Loads every TipoInterfaz row from the strConnInterfaz connection into a DropDownList, ordered by
' IDTipoInterfaz, with Nombre as each item's text and IDTipoInterfaz as its value; the public
' CargaComboDB simply forwards to the private loader.
Imports System.Web.UI.WebControls
Imports System.Web.UI

Public Class TipoInterfaz_Class
    '---------------------------------------------------------------------------------------------------------
    Inherits EntidadGenerica_Class

    Public Sub New()
    End Sub


    '---------------------------------------------------------------------------------------------------------
    Private Sub _CargaComboDB(ByRef ComboBox As DropDownList)

        Dim MyDB = TipoDB("strConnInterfaz")

        Dim strSQL As String = "SELECT IDTipoInterfaz, Nombre FROM TipoInterfaz"
        strSQL += " ORDER BY IDTipoInterfaz"

        Dim MyReg As DataSet = MyDB.SeleccionaDB(strSQL, "TipoInterfaz")
        Dim MyRegDet As DataTable
        Dim MyRow As DataRow

        Me._Err = MyDB.Err
        Me._ErrorStr = MyDB.ErrorStr

        ' On a database error the list is left as it was, not cleared.
        If Not (Me._Err) Then

            MyRegDet = MyReg.Tables(0)

            ' Clearing first means repeated calls replace the items rather than appending
            ' duplicates.
            ComboBox.Items.Clear()

            If MyRegDet.Rows.Count > 0 Then
                For Each MyRow In MyRegDet.Rows

                    ComboBox.Items.Add(MyRow.Item("Nombre"))
                    ' Sets the value on the item just added, which is the last one in the list.
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = MyRow.Item("IDTipoInterfaz")

                Next
            End If

        End If

        If Not (MyReg Is Nothing) Then
            MyReg.Dispose()
            MyReg = Nothing
        End If

        ' MyRegDet stays Nothing when the query reported an error, so this check skips it.
        If Not (MyRegDet Is Nothing) Then
            MyRegDet.Dispose()
            MyRegDet = Nothing
        End If

    End Sub
    '---------------------------------------------------------------------------------------------------------
    Public Sub CargaComboDB(ByRef ComboBox As DropDownList)
        Call _CargaComboDB(ComboBox)
    End Sub
    '---------------------------------------------------------------------------------------------------------
End Class
