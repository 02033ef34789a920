' Fills the five count columns (cells 9 to 13) of a data-grid row for several grouped views of
' incoming documents. Each Agrupado...8 function reads a grouping key from a fixed cell of the
' bound row: the document in cell 0, the document plus detail in cells 0 and 2, the origin in cell
' 3, the destination in cell 5, or the product in cell 7. It copies that key onto the supplied
' Conjunto_Class instance and asks CuentaPorCondicion for three counts in a fixed order, checking
' Err after each and reporting the first failure through DisplayError. The row passed in must have
' at least fourteen cells, because every function writes up to index 13.
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports Conjunto_Class
Imports System.Web.Mail
Imports WMS_Class

Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp
Imports System.Drawing.Color

Partial Public Class doc_AnalisisDoctoIngreso
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    ''' <summary>
    ''' Runs InitializeComponent during the Init event, so the designer's setup is in place before
    ''' Load and the data-binding events that call the functions below.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        '
        'CODEGEN: El Diseñador de formularios Web requiere esta llamada de método
        'No la modifique con el editor de código.
        '
        InitializeComponent()

    End Sub

#End Region

#Region "Sub ItemDataBound Agrupado"

#Region "Funcion AgrupadoDocumentoIngreso8"
    ''' <summary>
    ''' Counts by incoming document: the document key in cell 0 drives all three queries, and the
    ''' two sums derived from them go to cells 11 and 13.
    ''' </summary>
    Private Function AgrupadoDocumentoIngreso8(ByVal Conjunto As Conjunto_Class, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) As Boolean
        Dim Total As Double
        Dim TotalPendientes As Double
        Dim TotalEnProceso As Double
        Dim TotalTerminados As Double
        Dim TotalEliminados As Double

        ' Starts True and is cleared only at the end of the fully successful path, so True means
        ' either a blank key or a failed count, and the caller cannot tell the two apart from the
        ' return value.
        Dim Vacio As Boolean = True
        ' The DataGrid renders an empty or null bound value as "&nbsp;", so this text, not an
        ' empty string, marks a row with no document.
        If e.Item.Cells(0).Text <> "&nbsp;" Then
            'Traspasa los valores a la instancia de Conjunto
            Conjunto.IDDocumentoIngreso = e.Item.Cells(0).Text

            'Procede a realizar la consulta
            Total = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoDocto, Conjunto_Class.TipoCuenta.CuentaPallet)
            ' Err is tested after each call, so a failure stops the chain. Cells filled so far
            ' keep their counts, later cells keep whatever the grid bound into them, and the
            ' remaining queries are not run.
            If Not Conjunto.Err Then
                e.Item.Cells(9).Text = CStr(Total)
                ' Uses the same grouping option as the first count, with CuentaPalletEnContenedor
                ' as the count type, so only the count type differs between the first two queries.
                TotalPendientes = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoDocto, Conjunto_Class.TipoCuenta.CuentaPalletEnContenedor)
                If Not Conjunto.Err Then
                    e.Item.Cells(10).Text = CStr(TotalPendientes)
                    ' Cell 11 is the sum of the first two counts, not a separate query; for
                    ' example, Total 5 and TotalPendientes 3 give 8.
                    TotalTerminados = Total + TotalPendientes
                    e.Item.Cells(11).Text = CStr(TotalTerminados)
                    ' The third query switches the option to the container variant of the grouping
                    ' while keeping the CuentaPallet count type.
                    TotalEnProceso = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoDocto, Conjunto_Class.TipoCuenta.CuentaPallet)
                    If Not Conjunto.Err Then
                        e.Item.Cells(12).Text = CStr(TotalEnProceso)
                        ' Cell 13 adds the third count to the first, not to cell 11; with Total 5
                        ' and TotalEnProceso 2 it shows 7, whatever cell 10 held.
                        TotalEliminados = Total + TotalEnProceso
                        e.Item.Cells(13).Text = CStr(TotalEliminados)
                        Vacio = False
                    Else
                        ' Each failure branch passes the message held in ErrorStr to DisplayError
                        ' with the same False flag, and the function still returns True.
                        Common_Class.DisplayError(Me, Conjunto.ErrorStr, False)
                    End If
                Else
                    Common_Class.DisplayError(Me, Conjunto.ErrorStr, False)
                End If
            Else
                Common_Class.DisplayError(Me, Conjunto.ErrorStr, False)
            End If
        Else
            ' A blank key fills all five count cells with zero without querying, yet still returns
            ' True, just as the error branches do.
            e.Item.Cells(9).Text = CStr(0)
            e.Item.Cells(10).Text = CStr(0)
            e.Item.Cells(11).Text = CStr(0)
            e.Item.Cells(12).Text = CStr(0)
            e.Item.Cells(13).Text = CStr(0)
        End If
        Return Vacio
    End Function
#End Region

#Region "Funcion AgrupadoDetalleIngreso8"
    ''' <summary>
    ''' Counts by one detail line within a document; both cell 0 and cell 2 must be non-blank,
    ''' otherwise the row gets zeros.
    ''' </summary>
    Private Function AgrupadoDetalleIngreso8(ByVal Conjunto As Conjunto_Class, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) As Boolean
        Dim Total As Double
        Dim TotalPendientes As Double
        Dim TotalEnProceso As Double
        Dim TotalTerminados As Double
        Dim TotalEliminados As Double

        Dim Vacio As Boolean = True
        ' And, unlike AndAlso, evaluates both comparisons; if either cell is "&nbsp;", the row
        ' goes to the zero branch.
        If (e.Item.Cells(0).Text <> "&nbsp;" And e.Item.Cells(2).Text <> "&nbsp;") Then
            'Traspasa los valores a la instancia de Conjunto
            Conjunto.IDDocumentoIngreso = e.Item.Cells(0).Text
            ' CInt raises an exception for detail text that is not numeric, so such a row never
            ' reaches the Err checks or DisplayError.
            Conjunto.IDDetalleIngreso = CInt(e.Item.Cells(2).Text)

            'Procede a realizar la consulta
            Total = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoDetalle, Conjunto_Class.TipoCuenta.CuentaPallet)
            If Not Conjunto.Err Then
                e.Item.Cells(9).Text = CStr(Total)
                TotalPendientes = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoDetalle, Conjunto_Class.TipoCuenta.CuentaPalletEnContenedor)
                If Not Conjunto.Err Then
                    e.Item.Cells(10).Text = CStr(TotalPendientes)
                    TotalTerminados = Total + TotalPendientes
                    e.Item.Cells(11).Text = CStr(TotalTerminados)
                    ' The detail variants of the three options are used with the document and
                    ' detail keys set above; the sum logic for cells 11 and 13 matches the
                    ' document grouping.
                    TotalEnProceso = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoDetalle, Conjunto_Class.TipoCuenta.CuentaPallet)
                    If Not Conjunto.Err Then
                        e.Item.Cells(12).Text = CStr(TotalEnProceso)
                        TotalEliminados = Total + TotalEnProceso
                        e.Item.Cells(13).Text = CStr(TotalEliminados)
                        Vacio = False
                    Else
                        Common_Class.DisplayError(Me, Conjunto.ErrorStr, False)
                    End If
                Else
                    Common_Class.DisplayError(Me, Conjunto.ErrorStr, False)
                End If
            Else
                Common_Class.DisplayError(Me, Conjunto.ErrorStr, False)
            End If
        Else
            e.Item.Cells(9).Text = CStr(0)
            e.Item.Cells(10).Text = CStr(0)
            e.Item.Cells(11).Text = CStr(0)
            e.Item.Cells(12).Text = CStr(0)
            e.Item.Cells(13).Text = CStr(0)
        End If
        Return Vacio
    End Function
#End Region

#Region "Funcion AgrupadoOrigen8"
    ''' <summary>
    ''' Counts by origin: only cell 3 is read, and the document and detail keys are not touched
    ''' here, so they keep whatever values the instance already holds.
    ''' </summary>
    Private Function AgrupadoOrigen8(ByVal Conjunto As Conjunto_Class, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) As Boolean
        Dim Total As Double
        Dim TotalPendientes As Double
        Dim TotalEnProceso As Double
        Dim TotalTerminados As Double
        Dim TotalEliminados As Double

        Dim Vacio As Boolean = True
        ' "&nbsp;" is how the grid renders an empty origin cell.
        If e.Item.Cells(3).Text <> "&nbsp;" Then

            'Traspasa los valores a la instancia de Conjunto
            Conjunto.IDOrigen = e.Item.Cells(3).Text

            'Procede a realizar la consulta
            Total = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoOrigen, Conjunto_Class.TipoCuenta.CuentaPallet)
            If Not Conjunto.Err Then
                e.Item.Cells(9).Text = CStr(Total)
                TotalPendientes = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoOrigen, Conjunto_Class.TipoCuenta.CuentaPalletEnContenedor)
                If Not Conjunto.Err Then
                    e.Item.Cells(10).Text = CStr(TotalPendientes)
                    TotalTerminados = Total + TotalPendientes
                    e.Item.Cells(11).Text = CStr(TotalTerminados)
                    ' The container variant for origin feeds cell 12, and cell 13 again sums it
                    ' with the first count; for example, 4 and 6 give 10.
                    TotalEnProceso = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoOrigen, Conjunto_Class.TipoCuenta.CuentaPallet)
                    If Not Conjunto.Err Then
                        e.Item.Cells(12).Text = CStr(TotalEnProceso)
                        TotalEliminados = Total + TotalEnProceso
                        e.Item.Cells(13).Text = CStr(TotalEliminados)
                        Vacio = False
                    Else
                        Common_Class.DisplayError(Me, Conjunto.ErrorStr, False)
                    End If
                Else
                    Common_Class.DisplayError(Me, Conjunto.ErrorStr, False)
                End If
            Else
                Common_Class.DisplayError(Me, Conjunto.ErrorStr, False)
            End If
        Else
            e.Item.Cells(9).Text = CStr(0)
            e.Item.Cells(10).Text = CStr(0)
            e.Item.Cells(11).Text = CStr(0)
            e.Item.Cells(12).Text = CStr(0)
            e.Item.Cells(13).Text = CStr(0)
        End If
        Return Vacio
    End Function
#End Region

#Region "Funcion AgrupadoDestino8"
    ''' <summary>
    ''' Counts by destination from cell 5, using the same three-query order and the same row
    ''' arithmetic, where cell 11 is cell 9 plus cell 10 and cell 13 is cell 9 plus cell 12.
    ''' </summary>
    Private Function AgrupadoDestino8(ByVal Conjunto As Conjunto_Class, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) As Boolean
        Dim Total As Double
        Dim TotalPendientes As Double
        Dim TotalEnProceso As Double
        Dim TotalTerminados As Double
        Dim TotalEliminados As Double

        Dim Vacio As Boolean = True
        ' "&nbsp;" is how the grid renders an empty destination cell.
        If e.Item.Cells(5).Text <> "&nbsp;" Then

            'Traspasa los valores a la instancia de Conjunto
            Conjunto.IDDestino = e.Item.Cells(5).Text

            'Procede a realizar la consulta
            Total = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoDestino, Conjunto_Class.TipoCuenta.CuentaPallet)
            If Not Conjunto.Err Then
                e.Item.Cells(9).Text = CStr(Total)
                TotalPendientes = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoDestino, Conjunto_Class.TipoCuenta.CuentaPalletEnContenedor)
                If Not Conjunto.Err Then
                    e.Item.Cells(10).Text = CStr(TotalPendientes)
                    TotalTerminados = Total + TotalPendientes
                    e.Item.Cells(11).Text = CStr(TotalTerminados)
                    TotalEnProceso = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoDestino, Conjunto_Class.TipoCuenta.CuentaPallet)
                    If Not Conjunto.Err Then
                        e.Item.Cells(12).Text = CStr(TotalEnProceso)
                        TotalEliminados = Total + TotalEnProceso
                        e.Item.Cells(13).Text = CStr(TotalEliminados)
                        ' Reaching this line is the only way the function returns False.
                        Vacio = False
                    Else
                        Common_Class.DisplayError(Me, Conjunto.ErrorStr, False)
                    End If
                Else
                    Common_Class.DisplayError(Me, Conjunto.ErrorStr, False)
                End If
            Else
                Common_Class.DisplayError(Me, Conjunto.ErrorStr, False)
            End If
        Else
            e.Item.Cells(9).Text = CStr(0)
            e.Item.Cells(10).Text = CStr(0)
            e.Item.Cells(11).Text = CStr(0)
            e.Item.Cells(12).Text = CStr(0)
            e.Item.Cells(13).Text = CStr(0)
        End If
        Return Vacio

    End Function
#End Region

#Region "Funcion AgrupadoProducto8"
    ''' <summary>
    ''' Same counts keyed on the product in cell 7, scoped to the company typed in txtIDCompania, when one is typed.
    ''' </summary>
    Private Function AgrupadoProducto8(ByVal Conjunto As Conjunto_Class, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) As Boolean
        Dim Total As Double
        Dim TotalPendientes As Double
        Dim TotalEnProceso As Double
        Dim TotalTerminados As Double
        Dim TotalEliminados As Double

        Dim Vacio As Boolean = True
        ' The product cell alone decides between querying and zero-filling. Inside, the company id
        ' is taken from txtIDCompania only when the box has text and is converted through CLng
        ' then CInt, so non-numeric text or a value beyond Integer range raises an exception. An
        ' empty box leaves IDCompania at whatever the instance already holds.
        If e.Item.Cells(7).Text <> "&nbsp;" Then

            'Traspasa los valores a la instancia de Conjunto
            If Not txtIDCompania.Text = Nothing Then Conjunto.IDCompania = CInt(CLng(txtIDCompania.Text))
            Conjunto.IDProducto = e.Item.Cells(7).Text

            'Procede a realizar la consulta
            Total = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoProducto, Conjunto_Class.TipoCuenta.CuentaPallet)
            If Not Conjunto.Err Then
                e.Item.Cells(9).Text = CStr(Total)
                TotalPendientes = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoProducto, Conjunto_Class.TipoCuenta.CuentaPalletEnContenedor)
                If Not Conjunto.Err Then
                    e.Item.Cells(10).Text = CStr(TotalPendientes)
                    TotalTerminados = Total + TotalPendientes
                    e.Item.Cells(11).Text = CStr(TotalTerminados)
                    ' As in the other groupings, the third query uses the container option; the
                    ' company set above, if any, was assigned before the first query and so is in
                    ' place for all three counts.
                    TotalEnProceso = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoProducto, Conjunto_Class.TipoCuenta.CuentaPallet)
                    If Not Conjunto.Err Then
                        e.Item.Cells(12).Text = CStr(TotalEnProceso)
                        TotalEliminados = Total + TotalEnProceso
                        e.Item.Cells(13).Text = CStr(TotalEliminados)
                        Vacio = False
                    Else
                        Common_Class.DisplayError(Me, Conjunto.ErrorStr, False)
                    End If
                Else
                    Common_Class.DisplayError(Me, Conjunto.ErrorStr, False)
                End If
            Else
                Common_Class.DisplayError(Me, Conjunto.ErrorStr, False)
            End If
        Else
            e.Item.Cells(9).Text = CStr(0)
            e.Item.Cells(10).Text = CStr(0)
            e.Item.Cells(11).Text = CStr(0)
            e.Item.Cells(12).Text = CStr(0)
            e.Item.Cells(13).Text = CStr(0)
        End If
        ' Follows the same rule as the other groupings: False only after all three product counts
        ' have been written.
        Return Vacio
    End Function
#End Region


#End Region

End Class
