' Shared helpers for ASP.NET Web Forms pages. They fill DropDownLists with fixed option sets and,
' through overloads, preselect a value. They also toggle control styling, emit startup scripts or
' short-lived cookies for messages and windows, and save and restore per-user search, paging and
' visibility settings keyed by page URL plus a suffix. Other helpers size DataGrid pages and send
' mail from configuration loaded for system 1, and screen return URLs so only local paths pass.
' Each fill-and-select overload first calls its fill-only twin, which clears the list, so
' selecting must follow filling. Each Escribe* and Inicia* pair must build the same key for a
' value to round-trip.
Imports System.Web.UI

''' <summary>
''' Holds no fields, so the helpers keep no state between calls: everything they read or change is
''' passed in or loaded during the call.
''' </summary>
Public Class Common_Class

    ''' <summary>
    ''' Chooses which configured minimum page size RevisaTamanoGrid applies when the paging checkbox
    ''' is checked.
    ''' </summary>
    Public Enum TipoPaginacionMinima
        PaginacionMinima1
        PaginacionMinima2
    End Enum
    ''' <summary>
    '''  Funcion para cargar combo
    ''' </summary>
    Public Sub LlenaComboGenerico()

    End Sub
    ''' <summary>
    ''' llena combo del sexo
    ''' </summary>
    ''' <param name="ObjDDL"></param>
    Public Shared Sub LlenaComboSexo(ByRef ObjDDL As System.Web.UI.WebControls.DropDownList)
        ' Clearing first means a repeated call, such as on each postback, rebuilds the list
        ' instead of appending duplicates; every fill method below does the same.
        ObjDDL.Items.Clear()
        ObjDDL.Items.Add("M")
        ObjDDL.Items.Add("F")
    End Sub
    ''' <summary>
    ''' Any value other than "M", Nothing included, selects index 1 ("F"), because the comparison is
    ''' exact.
    ''' </summary>
    Public Shared Sub LlenaComboSexo(ByRef ObjDDL As System.Web.UI.WebControls.DropDownList, ByVal _SexStr As String)
        LlenaComboSexo(ObjDDL)
        If _SexStr = "M" Then
            ObjDDL.SelectedIndex = 0
        Else
            ObjDDL.SelectedIndex = 1
        End If
    End Sub
    ''' <summary>
    ''' Three options with "SI" preselected; the overload taking a value can only move the selection
    ''' to index 0 or 1.
    ''' </summary>
    Public Shared Sub LlenacomboSNIC(ByRef ObjDDL As System.Web.UI.WebControls.DropDownList)
        ObjDDL.Items.Clear()
        ObjDDL.Items.Add("SI")
        ObjDDL.Items.Add("NO")
        ObjDDL.Items.Add("IGUALCANTIDAD")
        ObjDDL.SelectedIndex = 0
    End Sub
    Public Shared Sub LlenacomboSN(ByRef ObjDDL As System.Web.UI.WebControls.DropDownList)
        ObjDDL.Items.Clear()
        ObjDDL.Items.Add("SI")
        ObjDDL.Items.Add("NO")
        ObjDDL.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' An exact "SI" selects index 0; every other value, including Nothing or an empty string,
    ''' selects "NO".
    ''' </summary>
    Public Shared Sub LlenacomboSN(ByRef ObjDDL As System.Web.UI.WebControls.DropDownList, ByVal _SN As String)
        LlenacomboSN(ObjDDL)
        If _SN = "SI" Then
            ObjDDL.SelectedIndex = 0
        Else
            ObjDDL.SelectedIndex = 1
        End If
    End Sub
    ''' <summary>
    ''' "SI" selects index 0 and any other value selects index 1 ("NO").
    ''' </summary>
    Public Shared Sub LlenacomboSNIC(ByRef ObjDDL As System.Web.UI.WebControls.DropDownList, ByVal _SN As String)
        LlenacomboSNIC(ObjDDL)
        If _SN = "SI" Then
            ObjDDL.SelectedIndex = 0
        Else
            ObjDDL.SelectedIndex = 1
        End If
    End Sub
    ''' <summary>
    ''' Two-item variant: "LoteInterno" sits at index 1 here, which LlenacomboIDTipoLote relies on
    ''' through Count - 1.
    ''' </summary>
    Public Shared Sub LlenacomboIDTipoLoteCA(ByRef ObjDDL As System.Web.UI.WebControls.DropDownList)
        ObjDDL.Items.Clear()
        ObjDDL.Items.Add("Ninguno")
        ObjDDL.Items.Add("LoteInterno")
        ObjDDL.SelectedIndex = 0
    End Sub
    Public Shared Sub LlenacomboTipoRotacion(ByRef ObjDDL As System.Web.UI.WebControls.DropDownList)
        ObjDDL.Items.Clear()
        ObjDDL.Items.Add("PEPS")
        ObjDDL.Items.Add("UEPS")
        ObjDDL.Items.Add("FEFO")
        ObjDDL.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Four-item variant: "LoteInterno" is last, at index 3, so Count - 1 reaches it just as in the
    ''' two-item list.
    ''' </summary>
    Public Shared Sub LlenacomboIDTipoLoteSA(ByRef ObjDDL As System.Web.UI.WebControls.DropDownList)
        ObjDDL.Items.Clear()
        ObjDDL.Items.Add("Ninguno")
        ObjDDL.Items.Add("LoteFabricante")
        ObjDDL.Items.Add("LoteProveedor")
        ObjDDL.Items.Add("LoteInterno")
        ObjDDL.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' No "Ninguno" entry, so the default index 0 is "LoteFabricante" and a lot type is always
    ''' chosen.
    ''' </summary>
    Public Shared Sub LlenacomboIDTipoLoteObligatorio(ByRef ObjDDL As System.Web.UI.WebControls.DropDownList)
        ObjDDL.Items.Clear()
        ObjDDL.Items.Add("LoteFabricante")
        ObjDDL.Items.Add("LoteProveedor")
        ObjDDL.Items.Add("LoteInterno")
        ObjDDL.SelectedIndex = 0
    End Sub

    Public Shared Sub LlenacomboCapacidadUbicacion(ByRef ObjDDL As System.Web.UI.WebControls.DropDownList)
        ObjDDL.Items.Clear()
        ObjDDL.Items.Add("CONJUNTO")
        ObjDDL.Items.Add("PIEZA")
        ObjDDL.Items.Add("VOLUMEN")
        ObjDDL.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' A value matching none of the three options leaves the index 0 set by the fill call, so
    ''' unknown input shows "CONJUNTO".
    ''' </summary>
    Public Shared Sub LlenacomboCapacidadUbicacion(ByRef ObjDDL As System.Web.UI.WebControls.DropDownList, ByVal _SN As String)
        LlenacomboCapacidadUbicacion(ObjDDL)
        If _SN = "CONJUNTO" Then
            ObjDDL.SelectedIndex = 0
        Else
            If _SN = "PIEZA" Then
                ObjDDL.SelectedIndex = 1
            Else
                If _SN = "VOLUMEN" Then
                    ObjDDL.SelectedIndex = 2
                End If
            End If
        End If
    End Sub

    Public Shared Sub LlenacomboVerificaLoteInterno(ByRef ObjDDL As System.Web.UI.WebControls.DropDownList)
        ObjDDL.Items.Clear()
        ObjDDL.Items.Add("SI")
        ObjDDL.Items.Add("NO")
        ObjDDL.Items.Add("LPROV_LFAB")
        ObjDDL.SelectedIndex = 0
    End Sub

    Public Shared Sub LlenacomboSNDescontinuado(ByRef ObjDDL As System.Web.UI.WebControls.DropDownList)
        ObjDDL.Items.Clear()
        ObjDDL.Items.Add("SI")
        ObjDDL.Items.Add("NO")
        ObjDDL.Items.Add("DESCONTINUADO")
        ObjDDL.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' "SI" maps to 0 and "NO" to 1. Anything else, including Nothing or an empty string, maps to 2
    ''' ("DESCONTINUADO").
    ''' </summary>
    Public Shared Sub LlenacomboSNDescontinuado(ByRef ObjDDL As System.Web.UI.WebControls.DropDownList, ByVal _SN As String)
        LlenacomboSNDescontinuado(ObjDDL)
        If _SN = "SI" Then
            ObjDDL.SelectedIndex = 0
        Else
            If _SN = "NO" Then
                ObjDDL.SelectedIndex = 1
            Else
                ObjDDL.SelectedIndex = 2
            End If
        End If
    End Sub

    ''' <summary>
    ''' "SI" maps to 0 and "NO" to 1. Any other value falls to index 2 ("LPROV_LFAB").
    ''' </summary>
    Public Shared Sub LlenacomboVerificaLoteInterno(ByRef ObjDDL As System.Web.UI.WebControls.DropDownList, ByVal _SN As String)
        LlenacomboVerificaLoteInterno(ObjDDL)
        If _SN = "SI" Then
            ObjDDL.SelectedIndex = 0
        Else
            If _SN = "NO" Then
                ObjDDL.SelectedIndex = 1
            Else
                ObjDDL.SelectedIndex = 2
            End If
        End If
    End Sub

    Public Shared Sub LlenacomboTipoOperacion(ByRef ObjDDL As System.Web.UI.WebControls.DropDownList)
        ObjDDL.Items.Clear()
        ObjDDL.Items.Add("+")
        ObjDDL.Items.Add("-")
        ObjDDL.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' The option set depends on _AsignaExistencias, and _TipoLote is mapped to a position in it.
    ''' For example, "SI" with "LoteInterno" builds the two-item list and selects index 1, while
    ''' "NO" with "LoteInterno" builds the four-item list and selects index 3. An unrecognised
    ''' _TipoLote keeps the fill call's index 0.
    ''' </summary>
    Public Shared Sub LlenacomboIDTipoLote(ByRef ObjDDL As System.Web.UI.WebControls.DropDownList, ByVal _TipoLote As String, ByVal _AsignaExistencias As String)
        ' Only an exact "SI" picks the two-item list; any other value, Nothing included, picks the
        ' four-item list.
        If _AsignaExistencias = "SI" Then
            LlenacomboIDTipoLoteCA(ObjDDL)
        Else
            LlenacomboIDTipoLoteSA(ObjDDL)
        End If

        If _TipoLote = "Ninguno" Then
            ObjDDL.SelectedIndex = 0

        ElseIf _TipoLote = "LoteFabricante" Then
            ObjDDL.SelectedIndex = 1

        ElseIf _TipoLote = "LoteProveedor" Then
            ObjDDL.SelectedIndex = 2

        ElseIf _TipoLote = "LoteInterno" Then
            ' Count - 1 works for both lists because "LoteInterno" is the last item in each.
            ObjDDL.SelectedIndex = ObjDDL.Items.Count - 1
        End If

    End Sub

    Public Shared Sub LlenacomboSNOb(ByRef ObjDDL As System.Web.UI.WebControls.DropDownList)
        ObjDDL.Items.Clear()
        ObjDDL.Items.Add("SI")
        ObjDDL.Items.Add("NO")
        ObjDDL.Items.Add("OB")
        ObjDDL.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' "SI" maps to 0 and "NO" to 1. Any other value, including Nothing, selects "OB" at index 2.
    ''' </summary>
    Public Shared Sub LlenacomboSNOb(ByRef ObjDDL As System.Web.UI.WebControls.DropDownList, ByVal _SN As String)
        LlenacomboSNOb(ObjDDL)
        If _SN = "SI" Then
            ObjDDL.SelectedIndex = 0
        ElseIf _SN = "NO" Then
            ObjDDL.SelectedIndex = 1
        Else
            ObjDDL.SelectedIndex = 2
        End If
    End Sub
    Public Shared Sub LlenacomboAsignaAndenPatio(ByRef ObjDDL As System.Web.UI.WebControls.DropDownList)
        ObjDDL.Items.Clear()
        ObjDDL.Items.Add("NO")
        ObjDDL.Items.Add("Manual")
        ObjDDL.Items.Add("Automatico")
        ObjDDL.Items.Add("Man/Auto")
        ObjDDL.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' The Select Case has no Case Else, so an unrecognised value keeps index 0 ("NO") from the
    ''' fill call.
    ''' </summary>
    Public Shared Sub LlenacomboAsignaAndenPatio(ByRef ObjDDL As System.Web.UI.WebControls.DropDownList, ByVal _AP As String)
        LlenacomboAsignaAndenPatio(ObjDDL)
        Select Case _AP
            Case "NO"
                ObjDDL.SelectedIndex = 0
            Case "Manual"
                ObjDDL.SelectedIndex = 1
            Case "Automatico"
                ObjDDL.SelectedIndex = 2
            Case "Man/Auto"
                ObjDDL.SelectedIndex = 3
        End Select
    End Sub

    Public Shared Sub LlenacomboPeriodo(ByRef ObjDDL As System.Web.UI.WebControls.DropDownList)
        ObjDDL.Items.Clear()
        ObjDDL.Items.Add("Diario")
        ObjDDL.Items.Add("Semanal")
        ObjDDL.Items.Add("Quincenal")
        ObjDDL.Items.Add("Mensual")
        ObjDDL.Items.Add("Anual")
        ObjDDL.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Monday comes first here, while DiaDeSemana numbers Sunday as 1, so an index in this list is
    ''' not a DiaDeSemana argument.
    ''' </summary>
    Public Shared Sub LlenacomboDia(ByRef ObjDDL As System.Web.UI.WebControls.DropDownList)
        ObjDDL.Items.Clear()
        ObjDDL.Items.Add("Lunes")
        ObjDDL.Items.Add("Martes")
        ObjDDL.Items.Add("Miercoles")
        ObjDDL.Items.Add("Jueves")
        ObjDDL.Items.Add("Viernes")
        ObjDDL.Items.Add("Sabado")
        ObjDDL.Items.Add("Domingo")
        ObjDDL.SelectedIndex = 0
    End Sub
    Public Shared Sub LlenacomboTipoConsumo(ByRef ObjDDL As System.Web.UI.WebControls.DropDownList)
        ObjDDL.Items.Clear()
        ObjDDL.Items.Add("Requerido")
        ObjDDL.Items.Add("Consumido")
        ObjDDL.Items.Add("Ajuste")
        ObjDDL.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Walks the items by setting SelectedIndex to each in turn and comparing SelectedValue. The
    ''' selection therefore changes as a side effect: it stays on a match, or ends on the last item
    ''' when nothing matches. _pos starts at 0, so no match and an empty list both return 0.
    ''' Example: with items "A", "B", "C" and _Valor "B", index 0 is tried, then index 1 matches and
    ''' 1 is returned with "B" selected.
    ''' </summary>
    Public Shared Function BuscaEnCombo(ByRef ObjDDL As System.Web.UI.WebControls.DropDownList, ByVal _Valor As String) As Integer
        Dim _pos As Integer

        For I As Integer = 0 To ObjDDL.Items.Count - 1
            ObjDDL.SelectedIndex = I
            If ObjDDL.SelectedValue = _Valor Then
                _pos = ObjDDL.SelectedIndex
                Exit For
            End If
        Next
        BuscaEnCombo = _pos
    End Function
    ''' <summary>
    ''' Same scan as BuscaEnCombo for a ListBox: the selection moves while searching, and a missing
    ''' value returns 0.
    ''' </summary>
    Public Shared Function BuscaEnLista(ByRef ObjLst As System.Web.UI.WebControls.ListBox, ByVal _Valor As String) As Integer
        Dim _pos As Integer
        For I As Integer = 0 To ObjLst.Items.Count - 1
            ObjLst.SelectedIndex = I
            If ObjLst.SelectedValue = _Valor Then
                _pos = ObjLst.SelectedIndex
                Exit For
            End If
        Next
        BuscaEnLista = _pos
    End Function
    ''' <summary>
    ''' Fills consecutive years from the configured start year through the current year plus a
    ''' configured number of years, then preselects the last one. Example: with start year S and an
    ''' offset of 2, the items run from S to the current year + 2. If the start is later than that
    ''' end, no items are added, and Count - 1 is -1, which clears the selection.
    ''' </summary>
    Public Shared Sub LlenaComboAnos(ByRef ObjDDL As System.Web.UI.WebControls.DropDownList)
        Dim _IDSistema As Integer = 1
        Dim IniAno As Integer
        Dim FinAno As Integer

        '---------------------------------------------------------------------------------
        'Se buscan los valores que seran los limites de los anios que se desplegaran en 
        'los combos, en este caso se buscan en la tabla configuracion del sistema
        '------------------------------------------------------------------------------
        IniAno = ConfiguracionSistema_Class.ValorAnioInicioCalendario(_IDSistema)
        FinAno = ConfiguracionSistema_Class.ValorMaxAnioCalendario(_IDSistema)
        ObjDDL.Items.Clear()
        '------------------------------------------------------------------------------------
        'Se hace el ciclo para insertar en el combo los anios obtenidos de la configuracion
        'del sistema
        '-----------------------------------------------------------------------------------
        For i As Long = IniAno To DateAndTime.Year(Now.AddYears(FinAno))
            ObjDDL.Items.Add(i.ToString)
        Next

        ObjDDL.SelectedIndex = ObjDDL.Items.Count - 1
    End Sub
    Public Shared Sub LlenaComboAnos(ByRef ObjDDL As System.Web.UI.WebControls.DropDownList, ByVal _AnoSel As Long)
        Dim IniAno As Integer
        ' The start year is read again with the same system id 1 that the fill call uses, so the
        ' index arithmetic below lines up with the items. Example: with items S through S+5,
        ' _AnoSel S+3 selects index 3, S+9 selects index 5 and S-1 selects index 0.
        IniAno = ConfiguracionSistema_Class.ValorAnioInicioCalendario(1)
        LlenaComboAnos(ObjDDL)
        ' The index is the year minus IniAno because the items are consecutive years starting at
        ' IniAno. Years past the last item fall back to the last item, and years before IniAno
        ' fall back to the first item.
        If _AnoSel - IniAno > ObjDDL.Items.Count - 1 Then
            ObjDDL.SelectedIndex = ObjDDL.Items.Count - 1
        ElseIf _AnoSel - IniAno < 0 Then
            ObjDDL.SelectedIndex = 0
        Else
            ObjDDL.SelectedIndex = _AnoSel - IniAno
        End If

    End Sub

    Public Shared Sub LlenaComboMeses(ByRef ObjDDL As System.Web.UI.WebControls.DropDownList)
        ObjDDL.Items.Clear()
        ObjDDL.Items.Add("Enero")
        ObjDDL.Items.Add("Febrero")
        ObjDDL.Items.Add("Marzo")
        ObjDDL.Items.Add("Abril")
        ObjDDL.Items.Add("Mayo")
        ObjDDL.Items.Add("Junio")
        ObjDDL.Items.Add("Julio")
        ObjDDL.Items.Add("Agosto")
        ObjDDL.Items.Add("Septiembre")
        ObjDDL.Items.Add("Octubre")
        ObjDDL.Items.Add("Noviembre")
        ObjDDL.Items.Add("Diciembre")
        ' DatePart returns the month as 1 to 12, and subtracting 1 gives index 0 to 11, which
        ' lines up with "Enero" at index 0.
        ObjDDL.SelectedIndex = DatePart(DateInterval.Month, Now) - 1
    End Sub

    ''' <summary>
    ''' Llena combo indicando las opciones mediante comas
    ''' </summary>
    ''' <param name="ObjDDL">Combo a llenar</param>
    ''' <param name="Cadena">
    '''cadena con las opciones, en este formato
    ''' "Remover De Condiciones, Remover De Condiciones Pasado,..."
    ''' </param>
    Public Shared Sub LlenacomboGral(ByRef ObjDDL As System.Web.UI.WebControls.DropDownList, ByVal Cadena As String)
        ' Splits Cadena on commas into trimmed items and selects the first. Example: "a, b,c": the
        ' first comma at 1 gives "a", the next search from 2 finds the comma at 4 and gives "b",
        ' and the final search returns -1, so the tail after the last comma gives "c". Text with
        ' no comma becomes a single item, and an empty string yields one empty item.
        Dim Pos As Integer
        Dim Pos2 As Integer
        Dim UltimaPos As Integer
        Dim Cad As String

        Pos = 0
        Pos2 = 0
        ObjDDL.Items.Clear()
        Pos2 = Cadena.IndexOf(",", Pos)
        If Pos2 = -1 Then
            ObjDDL.Items.Add(Cadena.Trim)
        Else
            While Pos2 >= 0
                Pos2 = Cadena.IndexOf(",", Pos)
                ' Each pass looks for the next comma at or after Pos. A positive index takes the
                ' text between Pos and that comma; -1 means no commas remain, so the Else branch
                ' takes the tail after UltimaPos and leaves the loop.
                If Pos2 > 0 Then
                    Cad = Cadena.Substring(Pos, Pos2 - Pos)
                    ObjDDL.Items.Add(Cad.Trim)
                    UltimaPos = Pos2
                    Pos = Pos2 + 1
                Else
                    Pos2 = Cadena.Length
                    Pos = UltimaPos + 1
                    Cad = Cadena.Substring(Pos, Pos2 - Pos)
                    ObjDDL.Items.Add(Cad.Trim)
                    Exit While
                End If
            End While
        End If
        ObjDDL.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' cControl is typed as Object and its members are resolved at run time, so it must expose
    ''' BackColor, BorderStyle and ReadOnly, as a TextBox does. Resetting to Color.Empty and NotSet
    ''' removes the inline styling that NoEditable applies, rather than setting new colours.
    ''' </summary>
    Public Shared Sub Editable(ByVal cControl As Object)
        cControl.BackColor = System.Drawing.Color.Empty
        cControl.BorderStyle = System.Web.UI.WebControls.BorderStyle.NotSet
        cControl.ReadOnly = False
    End Sub

    ''' <summary>
    ''' The gray background and groove border mark the control visually as read-only, and ReadOnly
    ''' stops user edits.
    ''' </summary>
    Public Shared Sub NoEditable(ByVal cControl As Object)
        cControl.BackColor = System.Drawing.Color.Gainsboro
        cControl.BorderStyle = System.Web.UI.WebControls.BorderStyle.Groove
        cControl.ReadOnly = True
    End Sub

    ''' <summary>
    ''' Height and Width are resolved at run time and set in pixels. Passing 1 and 1 produces the
    ''' size that TamanoVisible reports as hidden.
    ''' </summary>
    Public Shared Sub CambioTamano(ByVal cControl As Object, ByVal Alto As Integer, ByVal Ancho As Integer)
        cControl.Height = System.Web.UI.WebControls.Unit.Pixel(Alto)
        cControl.Width = System.Web.UI.WebControls.Unit.Pixel(Ancho)
    End Sub

    ''' <summary>
    ''' Only an exact 1-by-1 size counts as not visible. Any other size, including an unset one
    ''' whose Value is 0, returns True. Example: after CambioTamano(c, 1, 1) this returns False.
    ''' </summary>
    Public Shared Function TamanoVisible(ByVal cControl As Object) As Boolean
        If cControl.Height.Value = 1 And cControl.Width.Value = 1 Then
            TamanoVisible = False
        Else
            TamanoVisible = True
        End If
    End Function

    ''' <summary>
    ''' Builds a startup script that calls the page's showErrorScript function with the title and
    ''' text. When _CloseWindow is set, the script then submits the opener's Form1 and closes the
    ''' current window.
    ''' </summary>
    Public Shared Function MensajeSinCookies(ByRef Page As System.Web.UI.Page, ByVal vTitle As String, ByVal vText As String, Optional ByRef _CloseWindow As Boolean = False)
        Dim csname As String = "ClientScript"
        Dim cstype As Type = Page.GetType()
        Dim cs As ClientScriptManager = Page.ClientScript
        Dim cstext As String

        ' JavaScriptStringEncode escapes quotes, backslashes and line breaks, so the values stay
        ' inside their single-quoted JavaScript literals.
        cstext = "<script type=text/javascript>showErrorScript('" & System.Web.HttpUtility.JavaScriptStringEncode(vTitle) & "', '" & System.Web.HttpUtility.JavaScriptStringEncode(vText) & "');"
        If _CloseWindow Then
            cstext = cstext & " self.opener.document.Form1.submit(); self.close();"
        End If
        cstext = cstext & "</script>"


        ' This method, InsertaJavaScript and closeWindowSinCookies all register under the same key
        ' and page type. Only the first of them called during a request emits its script; later
        ' calls in that request are ignored.
        If Not cs.IsStartupScriptRegistered(cstype, csname) Then
            cs.RegisterStartupScript(cstype, csname, cstext)
        End If
    End Function

    ''' <summary>
    ''' strJavaScript is wrapped in a script tag as given, without encoding, so it must already be
    ''' valid JavaScript.
    ''' </summary>
    Public Shared Function InsertaJavaScript(ByRef Page As System.Web.UI.Page, ByVal strJavaScript As String)
        Dim csname As String = "ClientScript"
        Dim cstype As Type = Page.GetType()
        Dim cs As ClientScriptManager = Page.ClientScript
        Dim cstext As String

        cstext = "<script type=text/javascript>" & strJavaScript & "</script>"

        If Not cs.IsStartupScriptRegistered(cstype, csname) Then
            cs.RegisterStartupScript(cstype, csname, cstext)
        End If
    End Function

    Public Shared Function closeWindowSinCookies(ByRef Page As System.Web.UI.Page)
        Dim csname As String = "ClientScript"
        Dim cstype As Type = Page.GetType()
        Dim cs As ClientScriptManager = Page.ClientScript
        Dim cstext As String

        ' Relies on an opener window whose document has a form named Form1; the opener is posted
        ' back before this window closes.
        cstext = "<script type=text/javascript>self.opener.document.Form1.submit(); self.close();</script>"


        If Not cs.IsStartupScriptRegistered(cstype, csname) Then
            cs.RegisterStartupScript(cstype, csname, cstext)
        End If
    End Function

    ''' <summary>
    ''' Single quotes become double quotes before the message is shown, so "can't" is displayed as
    ''' can"t. A Nothing message shows nothing and registers no script.
    ''' </summary>
    Public Shared Sub DisplayError(ByRef Page As System.Web.UI.Page, ByVal ErrorStr As String, Optional ByRef _CloseWindow As Boolean = False)
        If Not IsNothing(ErrorStr) Then
            ErrorStr = ErrorStr.Replace("'", """")
            MensajeSinCookies(Page, "Error", ErrorStr, _CloseWindow)
        End If
    End Sub

    ''' <summary>
    ''' Same as DisplayError, but with a caller-supplied title; only the message text has its quotes
    ''' replaced.
    ''' </summary>
    Public Shared Sub DisplayMsg(ByRef Page As System.Web.UI.Page, ByVal titulo As String, ByVal msgStr As String, Optional ByRef _CloseWindow As Boolean = False)
        If Not IsNothing(msgStr) Then
            msgStr = msgStr.Replace("'", """")

            MensajeSinCookies(Page, titulo, msgStr, _CloseWindow)
        End If
    End Sub

    Public Shared Sub closeWindow(ByRef Page As System.Web.UI.Page)
        ' Indexing Response.Cookies by name creates the cookie if it is absent, so only the expiry
        ' is set here. The cookie itself is the signal, and it lasts four seconds after the
        ' response.
        Page.Response.Cookies.Item("closeWindows").Expires = Now.AddSeconds(4)
    End Sub

    ''' <summary>
    ''' The four text values go into sub-keys of the "confirm" cookie, which is given no expiry
    ''' here. Only the separate "confirmWindow" cookie gets the four-second lifetime.
    ''' </summary>
    Public Shared Sub confirmWindow(ByRef Page As System.Web.UI.Page, ByVal titulo As String, ByVal tituloboton1 As String, ByVal tituloboton2 As String, ByVal mensaje As String)
        Page.Response.Cookies.Item("confirm").Item("text") = mensaje
        Page.Response.Cookies.Item("confirm").Item("title") = titulo
        Page.Response.Cookies.Item("confirm").Item("titlebutton1") = tituloboton1
        Page.Response.Cookies.Item("confirm").Item("titlebutton2") = tituloboton2
        Page.Response.Cookies.Item("confirmWindow").Expires = Now.AddSeconds(4)
    End Sub

    Public Shared Sub openWindow(ByRef Page As System.Web.UI.Page, ByVal _url As String)
        ' The target URL travels as the URL sub-key of the same cookie that expires four seconds
        ' later.
        Page.Response.Cookies.Item("openWindow").Item("URL") = _url
        Page.Response.Cookies.Item("openWindow").Expires = Now.AddSeconds(4)
    End Sub

    ''' <summary>
    ''' Saves the search field and search text under keys formed from the page URL, such as
    ''' "Lista.aspx.CampoBusqueda" and "Lista.aspx.Busqueda". vp.Err is read once, after both
    ''' writes, to decide whether True is returned. IniciaBusqueda reads the same keys back.
    ''' </summary>
    Public Shared Function EscribeBusqueda(ByVal _IDUsuario As String, ByVal _URL As String, ByVal _ddlBusqueda As String, ByVal _txtBusqueda As String) As Boolean
        Dim vp As New VariablesPC_Class
        EscribeBusqueda = False

        vp.Escribe(_IDUsuario, _URL & ".CampoBusqueda", _ddlBusqueda)
        vp.Escribe(_IDUsuario, _URL & ".Busqueda", _txtBusqueda)
        If vp.Err = False Then EscribeBusqueda = True
    End Function
    ''' <summary>
    ''' A Nothing suffix concatenates as empty, so the default key ends in ".Paginacion", while
    ''' suffix "2" gives ".Paginacion2". The Boolean is stored as the text "True" or "False", which
    ''' IniciaPaginacion converts back.
    ''' </summary>
    Public Shared Function EscribePaginacion(ByVal _IDUsuario As String, ByVal _URL As String, ByVal _chkPaginacion As Boolean, Optional ByVal _numchkPaginacion1 As String = Nothing) As Boolean
        Dim vp As New VariablesPC_Class
        EscribePaginacion = False
        vp.Escribe(_IDUsuario, _URL & ".Paginacion" & _numchkPaginacion1, CStr(_chkPaginacion))
        If vp.Err = False Then EscribePaginacion = True

    End Function

    ''' <summary>
    ''' Uses the same key scheme as EscribePaginacion, with ".Visible" plus the optional suffix;
    ''' IniciaVisible must be given the same suffix to read it.
    ''' </summary>
    Public Shared Function EscribeVisible(ByVal _IDUsuario As String, ByVal _URL As String, ByVal _chkVisible As Boolean, Optional ByVal _numchkVisible1 As String = Nothing) As Boolean
        Dim vp As New VariablesPC_Class
        EscribeVisible = False
        vp.Escribe(_IDUsuario, _URL & ".Visible" & _numchkVisible1, CStr(_chkVisible))
        If vp.Err = False Then EscribeVisible = True

    End Function

    ''' <summary>
    ''' Stores the checkbox state as "True" or "False" under ".URLDestino"; IniciaIrURL restores it.
    ''' </summary>
    Public Shared Function EscribeIrURL(ByVal _IDUsuario As String, ByVal _URL As String, ByVal _chkPaginacion As Boolean) As Boolean
        Dim vp As New VariablesPC_Class
        EscribeIrURL = False
        vp.Escribe(_IDUsuario, _URL & ".URLDestino", CStr(_chkPaginacion))
        If vp.Err = False Then EscribeIrURL = True

    End Function


    ''' <summary>
    ''' Restores what EscribeBusqueda saved. The DropDownList must already be filled and must
    ''' contain the saved value, because setting SelectedValue to a missing value throws once the
    ''' list has items.
    ''' </summary>
    Public Shared Sub IniciaBusqueda(ByVal _IDUsuario As String, ByVal _URL As String, ByRef _ddlBusqueda As System.Web.UI.WebControls.DropDownList, ByRef _txtBusqueda As System.Web.UI.WebControls.TextBox)
        Dim vp As New VariablesPC_Class
        Dim CampoBusqueda As String
        Dim Busqueda As String

        CampoBusqueda = vp.ObtieneValor(_IDUsuario, _URL & ".CampoBusqueda")
        Busqueda = vp.ObtieneValor(_IDUsuario, _URL & ".Busqueda")

        ' For a String, comparing with Nothing also treats "" as Nothing, so a missing or empty
        ' saved value leaves the control as it is.
        If CampoBusqueda <> Nothing Then
            _ddlBusqueda.SelectedValue = CampoBusqueda
        End If

        If Busqueda <> Nothing Then
            _txtBusqueda.Text = Busqueda
        End If

    End Sub

    ''' <summary>
    ''' The saved text is converted to Boolean on assignment. "True" or "False" works, but other
    ''' non-empty text throws InvalidCastException. The suffix must match the one given to
    ''' EscribePaginacion.
    ''' </summary>
    Public Shared Sub IniciaPaginacion(ByVal _IDUsuario As String, ByVal _URL As String, ByRef _chkPaginacion As System.Web.UI.WebControls.CheckBox, Optional ByVal _numchkPaginacion1 As String = Nothing)
        Dim vp As New VariablesPC_Class
        Dim CampoPaginacion As String
        CampoPaginacion = vp.ObtieneValor(_IDUsuario, _URL & ".Paginacion" & _numchkPaginacion1)
        If CampoPaginacion <> Nothing Then
            _chkPaginacion.Checked = CampoPaginacion
        End If
    End Sub

    ''' <summary>
    ''' Works like IniciaPaginacion for the ".Visible" key and its optional suffix.
    ''' </summary>
    Public Shared Sub IniciaVisible(ByVal _IDUsuario As String, ByVal _URL As String, ByRef _chkVisible As System.Web.UI.WebControls.CheckBox, Optional ByVal _numchkVisible1 As String = Nothing)
        Dim vp As New VariablesPC_Class
        Dim CampoVisible As String
        CampoVisible = vp.ObtieneValor(_IDUsuario, _URL & ".Visible" & _numchkVisible1)
        If CampoVisible <> Nothing Then
            _chkVisible.Checked = CampoVisible
        End If
    End Sub
    ''' <summary>
    ''' Reads the ".URLDestino" value written by EscribeIrURL into a checkbox, with the same Boolean
    ''' conversion as IniciaPaginacion.
    ''' </summary>
    Public Shared Sub IniciaIrURL(ByVal _IDUsuario As String, ByVal _URL As String, ByRef _chkPaginacion As System.Web.UI.WebControls.CheckBox)
        Dim vp As New VariablesPC_Class
        Dim CampoPaginacion As String
        CampoPaginacion = vp.ObtieneValor(_IDUsuario, _URL & ".URLDestino")
        If CampoPaginacion <> Nothing Then
            _chkPaginacion.Checked = CampoPaginacion
        End If
    End Sub

    ''' <summary>
    ''' The numbering runs from 1 for Sunday to 7 for Saturday. A value outside 1 to 7 matches no
    ''' Case, so the function returns Nothing.
    ''' </summary>
    Public Shared Function DiaDeSemana(ByVal iDia As Integer) As String

        ' -----------------------------------------------------------------------------------------
        ' Descripcion regresa el nombre del dia en la semana, considerando el numero del dia
        ' Parametros: recibe un numero del 1 al 7 
        '------------------------------------------------------------------------------------------

        Select Case iDia
            Case 1
                DiaDeSemana = "Domingo"
            Case 2
                DiaDeSemana = "Lunes"
            Case 3
                DiaDeSemana = "Martes"
            Case 4
                DiaDeSemana = "Miercoles"
            Case 5
                DiaDeSemana = "Jueves"
            Case 6
                DiaDeSemana = "Viernes"
            Case 7
                DiaDeSemana = "Sabado"
        End Select
    End Function
    ''' <summary>
    ''' Sets the grid's page size from configuration and rebinds it. With the checkbox unchecked,
    ''' the page size is the maximum, and paging is switched on only if the grid currently holds
    ''' more rows than that. With it checked, the page size is the chosen minimum and AllowPaging is
    ''' left as it was. Example: with a maximum of 100 and 150 rows held, unchecked gives PageSize
    ''' 100 with paging on.
    ''' </summary>
    Public Shared Sub RevisaTamanoGrid(ByVal _chkPaginacion As System.Web.UI.WebControls.CheckBox, ByVal TipoPaginacionMinima As TipoPaginacionMinima, ByRef _DGDatos As System.Web.UI.WebControls.DataGrid)
        Dim PaginacionMaxima As Integer
        Dim PaginacionMinima As Integer
        Dim _IDSistema As Integer

        _IDSistema = 1
        PaginacionMaxima = ConfiguracionSistema_Class.ValorPaginacionMaxima(_IDSistema)

        Select Case TipoPaginacionMinima
            Case TipoPaginacionMinima.PaginacionMinima1
                PaginacionMinima = ConfiguracionSistema_Class.ValorPaginacionMinima1(_IDSistema)
            Case TipoPaginacionMinima.PaginacionMinima2
                PaginacionMinima = ConfiguracionSistema_Class.ValorPaginacionMinima2(_IDSistema)
        End Select

        'Determina el tamanio de la pagina segun si la Paginacion esta o no seleccionada
        If _chkPaginacion.Checked = False Then
            _DGDatos.PageSize = PaginacionMaxima
            If _DGDatos.Items.Count > _DGDatos.PageSize Then
                _DGDatos.AllowPaging = True
            End If
        Else
            _DGDatos.PageSize = PaginacionMinima
        End If
        ' The grid binds here, so its DataSource must be set before this call. The PageCount
        ' checked next comes from this bind.
        _DGDatos.DataBind()
        ' A page index past the last page throws, as .NET's DataGrid does (Mono's binds an empty
        ' page): the callers' Catch goes back to the first page.
        If _DGDatos.AllowPaging AndAlso _DGDatos.CurrentPageIndex > 0 AndAlso _DGDatos.CurrentPageIndex >= _DGDatos.PageCount Then
            Throw New System.Web.HttpException("Invalid CurrentPageIndex value.")
        End If

    End Sub

    ''' <summary>
    ''' Sends a plain-text mail from the configured address, with a copy to that same address. It
    ''' returns True only once Send has succeeded. Any exception is caught and the function returns
    ''' False. ArchivoAdjunto is a comma-separated list of file names relative to the
    ''' strRutaArchivoAdjunto app setting. The names are not trimmed, so they must be listed without
    ''' spaces after the commas.
    ''' </summary>
    Public Shared Function MandaMail(ByRef Para As String, ByRef Asunto As String, ByRef Mensaje As String, Optional ByRef ArchivoAdjunto As String = "") As Boolean
        Dim ConfSistema As ConfiguracionSistema_Class
        Dim De As String


        Try
            ' An empty recipient compares equal to Nothing, so both return False before any
            ' configuration is loaded.
            If Para <> Nothing Then

                ConfSistema = New ConfiguracionSistema_Class
                ConfSistema.IDSistema = 1
                ConfSistema.SeleccionaProceso()

                Dim arr As Array
                De = ConfSistema.CorreoElectronico
                Dim i As Integer

                Dim SmtpMail As New System.Net.Mail.SmtpClient(ConfSistema.ServidorSMTP, ConfSistema.PuertoSMTP)
                Dim mm As New System.Net.Mail.MailMessage(De, Para, Asunto, Mensaje)
                mm.CC.Add(De)
                If ArchivoAdjunto <> "" Then
                    arr = ArchivoAdjunto.Split(",")
                    For i = 0 To arr.Length() - 1
                        ' The full path of each file is built in Ruta, so ArchivoAdjunto keeps
                        ' the caller's list, and every listed file is deleted after sending.
                        Dim Ruta As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strRutaArchivoAdjunto").GetValue(0) + arr(i).ToString()
                        mm.Attachments.Add(New System.Net.Mail.Attachment(Ruta))
                    Next

                End If


                SmtpMail.Credentials = New System.Net.NetworkCredential(ConfSistema.UsuarioSMTP, ConfSistema.PasswordSMTP)
                ' Disposing the message in Finally releases the attachment file handles whether
                ' Send succeeds or throws. The deletes below need those handles released.
                Try
                    SmtpMail.Send(mm)
                Finally
                    mm.Dispose()
                End Try
                ' The result is assigned before the files are deleted, so if a delete throws, the
                ' Catch still leaves the function returning True.
                MandaMail = True
                mm = Nothing
                SmtpMail = Nothing
                ConfSistema = Nothing
                ' This step is reached only after a successful Send, so attachments are deleted
                ' only once they have been sent. Each path is rebuilt exactly as it was built for
                ' attaching.
                If ArchivoAdjunto <> "" Then
                    For i = 0 To arr.Length() - 1
                        System.IO.File.Delete(System.Configuration.ConfigurationSettings.AppSettings.GetValues("strRutaArchivoAdjunto").GetValue(0) + arr(i).ToString())
                    Next
                End If
            End If

        Catch exc As Exception

        End Try
    End Function

    ''' <summary>
    ''' Works like MandaMail, but sends the body as HTML over SSL on the configured port and adds
    ''' the recipient through To.Add. The attachment files are left on disk. The function returns
    ''' False for an empty recipient or any exception.
    ''' </summary>
    Public Shared Function MandaNotificacion(ByRef Para As String, ByRef Asunto As String, ByRef Mensaje As String, Optional ByRef ArchivoAdjunto As String = "") As Boolean
        Dim ConfSistema As ConfiguracionSistema_Class
        Dim De As String
        Try
            If Para <> Nothing Then

                ConfSistema = New ConfiguracionSistema_Class
                ConfSistema.IDSistema = 1
                ConfSistema.SeleccionaProceso()

                Dim arr As Array
                De = ConfSistema.CorreoElectronico
                Dim i As Integer

                Dim msgMail As New System.Net.Mail.MailMessage
                Dim smtp As New System.Net.Mail.SmtpClient(ConfSistema.ServidorSMTP)

                msgMail.Subject = Asunto
                msgMail.From = New System.Net.Mail.MailAddress(De)

                If ArchivoAdjunto <> "" Then
                    arr = ArchivoAdjunto.Split(",")
                    For i = 0 To arr.Length() - 1
                        Dim Ruta As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strRutaArchivoAdjunto").GetValue(0) + arr(i).ToString()
                        Dim Adjunto As New System.Net.Mail.Attachment(Ruta)
                        msgMail.Attachments.Add(Adjunto)
                    Next
                End If
                smtp.Credentials = New System.Net.NetworkCredential(ConfSistema.UsuarioSMTP, ConfSistema.PasswordSMTP)
                msgMail.To.Add(Para)
                msgMail.CC.Add(ConfSistema.CorreoElectronico)
                msgMail.Body = Mensaje
                msgMail.IsBodyHtml = True
                smtp.EnableSsl = True
                smtp.Port = ConfSistema.PuertoSMTP

                Try
                    smtp.Send(msgMail)
                Finally
                    ' Disposing the attachments releases their file handles even when Send throws;
                    ' the files themselves are kept.
                    msgMail.Attachments.Dispose()
                End Try
                MandaNotificacion = True

            End If

        Catch exc As Exception

        End Try
    End Function
    Public Shared Function ObtieneProyecto() As String
        Dim DB As DBNew_Class = New DBNew_Class
        Dim sqlp As String
        sqlp = "SELECT IDProyecto FROM Proyecto(NOLOCK)"
        ' With no ORDER BY, the row whose IDProyecto comes back first is not fixed when the table
        ' holds several. The NOLOCK hint reads without taking shared locks.
        ObtieneProyecto = DB.ObtienePrimerDato(sqlp)
        DB.Dispose()
    End Function

    Public Shared Function ObtieneSubProyecto(ByVal IDCompania As String) As String
        Dim DB As DBNew_Class = New DBNew_Class
        Dim sqlp As String

        ' CLng(Val(...)) reduces the company id to a number before it goes into the SQL text. Val
        ' reads leading digits, so "12abc" becomes 12 and non-numeric text becomes 0. IsNull turns
        ' a NULL subproject into an empty string.
        sqlp = "SELECT IsNull(IDSubProyecto,'')IDSubProyecto FROM ConfiguracionCompania(NOLOCK)WHERE IDCompania=" & CLng(Val(IDCompania))
        ObtieneSubProyecto = DB.ObtienePrimerDato(sqlp)
        DB.Dispose()
    End Function

    Public Shared Sub LongitudTextConjunto(ByRef IDCompania As String, ByRef txtIDConjunto As System.Web.UI.WebControls.TextBox)
        Dim DB As DBNew_Class = New DBNew_Class
        Dim sql As String
        Dim Longitud As String
        sql = "SELECT LongitudConjunto FROM ConfiguracionCompania(NOLOCK)WHERE IDCompania=" & CLng(Val(IDCompania))
        Longitud = DB.ObtienePrimerDato(sql)

        ' A numeric configured value such as "8" sets MaxLength to 8; an empty or non-numeric
        ' result falls back to 15.
        If IsNumeric(Longitud) Then
            txtIDConjunto.MaxLength = CInt(Longitud)
        Else
            txtIDConjunto.MaxLength = 15
        End If
        DB.Dispose()
    End Sub


    Public Shared Function UrlRetornoLocal(ByVal url As String) As String
        If String.IsNullOrEmpty(url) Then Return String.Empty
        For Each c As Char In url
            ' A control or whitespace character anywhere in the URL rejects it.
            If Char.IsControl(c) OrElse Char.IsWhiteSpace(c) Then Return String.Empty
        Next
        ' A leading "//", "/\" or "\" is rejected because such a URL can point at another host.
        If url.StartsWith("//") OrElse url.StartsWith("/\") OrElse url.StartsWith("\") Then Return String.Empty
        Dim fin As Integer = url.IndexOfAny(New Char() {"/"c, "?"c, "#"c})
        Dim dosPuntos As Integer = url.IndexOf(":"c)
        ' A colon before the first "/", "?" or "#" marks a scheme such as "http:", so the URL is
        ' rejected. A colon later in the path or query is allowed.
        If dosPuntos >= 0 AndAlso (fin < 0 OrElse dosPuntos < fin) Then Return String.Empty
        Return url
    End Function

End Class
