' Manages the advanced zoom-level tab of the symbol property form: two ComboBoxAdv lists give a
' From and To zoom percentage, and option buttons choose between always displaying the symbol and
' displaying it only within that range. Entering the tab fills both lists from
' DDSPublicConstants.GetZoomValuesCollection and loads the current values of ObjPositionSymbol3;
' leaving it writes the display mode and the parsed range back to that object. Combo events clean
' stray text around the "%" sign, keep To from falling below From, and enable or disable btnOK
' through SetOkButton. The tab must be entered before SetOkButton is useful, because entering
' records IsBtnOkEnabled, which caps the OK state. Each method reports exceptions through
' objComOper.SendErrorToAm5 with ddsErrContext set to the method name, and a Boolean function that
' fails this way returns False.
Imports DDSCommonInterface
Imports Syncfusion.Windows.Forms.Diagram

Namespace TabSheetsWithComboDropDown
Partial Public Class frmSymbolProperty
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checks that the table rows describe ObjPositionSymbol3: its SymbolTagID must match
    ''' Symbol_Tag_ID in row 0, or in row 1 when there is one. Its converted symbol type must then
    ''' equal row 0's Symbol_Type_ID and ObjSymbol.TypeID. The type check always reads row 0, even
    ''' when only row 1 matched the tag. An empty table throws at row 0 and the function returns
    ''' False.
    ''' </summary>
    Private Function IsFoundIDMatch(ByVal dtb As DataTable, ByVal objPositionDbSymbolTypeID As Long) As Boolean
        Try
            ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
            If CLng(dtb.Rows(CInt(0))("Symbol_Tag_ID")) <> ObjPositionSymbol3.SymbolTagID Then
                If (dtb.Rows.Count > 1) Then
                    If CLng(dtb.Rows(1)("Symbol_Tag_ID")) <> ObjPositionSymbol3.SymbolTagID Then
                        Return False
                    End If
                Else
                    Return False
                End If
            End If
            ' Any failure to convert the symbol type ends the check as no match.
            If Not DDSPositionSymbol.ConvertToDBSymbolTypeID(ObjPositionSymbol3.SymbolType, objPositionDbSymbolTypeID) Then
                Return False
            End If

            If (CLng(dtb.Rows(CInt(0))("Symbol_Type_ID")) <> objPositionDbSymbolTypeID) Then
                Return False
            End If
            Return (objPositionDbSymbolTypeID = ObjPositionSymbol3.ObjSymbol.TypeID)


        Catch ex As Exception
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, ddsErrContext)
        End Try

    End Function

    ''' <summary>
    ''' Returns True only when the symbol has a positive Tag and a SYMBOL_POSITION_PROPERTY row
    ''' exists for its SymbolPositionTagID. A missing position symbol or inner symbol is reported
    ''' and treated as not saved.
    ''' </summary>
    Private Function IsSymbolPositionAlreadySaved() As Boolean
        Try
            ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name

            If ((ObjPositionSymbol3 Is Nothing) OrElse (ObjPositionSymbol3.ObjSymbol Is Nothing)) Then
                objComOper.SendErrorToAm5("0", "ObjPositionSymbol or objSymbol is nothing!", ddsErrContext)
                Return False
            End If

            ' A Tag of zero or below means the symbol has no stored identity, so no database
            ' lookup is made.
            If (ObjPositionSymbol3.ObjSymbol.Tag <= 0) Then
                Return False
            End If

            Dim commentDB As New DDSDB
            Dim dtb As DataTable
            dtb = commentDB.GetByKey("SYMBOL_POSITION_PROPERTY", "Symbol_Position_Tag_ID", "Long", ObjPositionSymbol3.SymbolPositionTagID.ToString, 1, False)
            Return commentDB.IsFound(dtb)

        Catch ex As Exception
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Only a button that was enabled when the tab was entered can change here. It is then switched
    ''' on or off by zoom validity. A button that started disabled is never turned on by this
    ''' method.
    ''' </summary>
    Private Sub SetOkButton()
        Try
            If (Me.IsBtnOkEnabled) Then
                'disable the ok button if the some validations fail
                Me.btnOK.Enabled = Me.IsZoomValuesValid
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the text up to the first "%" and drops what follows, so "asdf%sdg" becomes "asdf%".
    ''' Text with no "%", or with "%" as its first character, is left unchanged. Callers pass a
    ''' combo's Text property ByRef, so VB writes the trimmed value back to the control.
    ''' </summary>
    Private Sub FixNotValidZoomValue(ByRef ZoomText As String)
        Try
            Dim ind As Integer
            'wrong zoom value like "asdf%sdg"
            ind = ZoomText.IndexOf("%")
            If ind > 0 Then
                ZoomText = ZoomText.Substring(0, ind) & "%"
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Valid means both texts are non-empty and From, without its "%", is not greater than To. For
    ''' example "10%" and "5%" gives 10 &gt; 5, so False. Non-numeric text makes CInt throw, which
    ''' is reported and yields False.
    ''' </summary>
    Private Function IsZoomValuesValid() As Boolean
        Try
            If (Me.cboAdvZoomLevelFrom.Text Is Nothing OrElse Me.cboAdvZoomLevelTo.Text Is Nothing) Then
                Return False
            End If

            If (Me.cboAdvZoomLevelFrom.Text = "" OrElse Me.cboAdvZoomLevelTo.Text = "") Then
                Return False
            End If

            If (CInt(Me.cboAdvZoomLevelFrom.Text.Replace("%", "")) > CInt(Me.cboAdvZoomLevelTo.Text.Replace("%", ""))) Then
                Return False
            End If

            Return True

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Trims the sender combo's text to its number plus a single "%". Example "asdf%sdg%": indFirst
    ''' is 4 and indLast is 8, so Remove(5) leaves "asdf%", and the Substring step rebuilds the same
    ''' "asdf%". For "50%x", only the Substring step applies, giving "50%".
    ''' </summary>
    Private Sub CleanZoomValueGarbage(ByRef sender As Object)
        Try
            Dim cboAdvZoomLevel As Syncfusion.Windows.Forms.Tools.ComboBoxAdv
            cboAdvZoomLevel = CType(sender, Syncfusion.Windows.Forms.Tools.ComboBoxAdv)

            Dim indFirst As Integer, indLast As Integer
            indFirst = cboAdvZoomLevel.Text.IndexOf("%")
            indLast = cboAdvZoomLevel.Text.LastIndexOf("%")

            'wrong zoom value like "asdf%sdg%"
            If cboAdvZoomLevel.Text.IndexOf("%") <> cboAdvZoomLevel.Text.LastIndexOf("%") Then
                ' Remove cuts at indFirst + 1, which keeps the first "%" and everything before it,
                ' so indFirst stays valid for the next step.
                cboAdvZoomLevel.Text = cboAdvZoomLevel.Text.Remove(indFirst + 1)
            End If

            If indFirst > 0 Then
                cboAdvZoomLevel.Text = cboAdvZoomLevel.Text.Substring(0, indFirst) & "%"
            End If

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, ddsErrContext)
        End Try

    End Sub

    ''' <summary>
    ''' Wired to both combos. It disables OK outright while either text is empty; otherwise it
    ''' cleans the text of the combo that changed and then re-evaluates OK.
    ''' </summary>
    Private Sub cboAdvZoomLevelSelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAdvZoomLevelTo.SelectedValueChanged, cboAdvZoomLevelFrom.SelectedValueChanged
        Try
            If (String.IsNullOrEmpty(Me.cboAdvZoomLevelFrom.Text) OrElse String.IsNullOrEmpty(Me.cboAdvZoomLevelTo.Text)) Then
                Me.btnOK.Enabled = False
                Exit Sub
            End If

            Me.CleanZoomValueGarbage(sender)

            Me.SetOkButton()

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, ddsErrContext)
        End Try

    End Sub

    ''' <summary>
    ''' When From changes to a listed value that exceeds To, the To list is rebuilt from that
    ''' value's position onward, and To is set equal to From. Example: if the collection is 5, 10,
    ''' 25, ..., From is 25% (index 2) and To is 10%, then To's list starts at 25% and its text
    ''' becomes "25%".
    ''' </summary>
    Private Sub cboAdvZoomLevelFrom_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAdvZoomLevelFrom.Leave
        Dim indZoomAlreadySet As Integer
        Dim index As Integer
        Try
            Dim nZoomValueToUse As Integer
            'to avoid same value focus lost/focus got 
            If Me.ObjPositionSymbol3.ZoomLevelFrom = CLng(cboAdvZoomLevelFrom.Text.Replace("%", "")) Then
                Exit Sub
            End If

            nZoomValueToUse = CInt(cboAdvZoomLevelFrom.TextBox.Text.Replace("%", ""))
            ' Typed values not in the zoom collection give -1 here. No list adjustment or cleanup
            ' happens for them.
            indZoomAlreadySet = zoomValuesCollections.IndexOf(nZoomValueToUse)
            'the wrong value inserted by user
            If indZoomAlreadySet = -1 Then
                Exit Sub
            End If
            If (CInt(Me.cboAdvZoomLevelTo.Text.Replace("%", "")) < CInt(Me.cboAdvZoomLevelFrom.Text.Replace("%", ""))) Then
                cboAdvZoomLevelTo.Items.Clear()
                For index = indZoomAlreadySet To zoomValuesCollections.Count - 1
                    ' Copies items by index from the From list, which relies on both lists having
                    ' been filled in the collection's order when the tab was entered.
                    cboAdvZoomLevelTo.Items.Add(cboAdvZoomLevelFrom.Items(index))
                Next index
                cboAdvZoomLevelTo.TextBox.Text = Me.cboAdvZoomLevelFrom.Text

            End If

            Me.CleanZoomValueGarbage(sender)

            Me.SetOkButton()

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, ddsErrContext)
        End Try

    End Sub

    ''' <summary>
    ''' Forwards to the shared handler, which is also wired to this event directly, so one change
    ''' reaches it by both paths.
    ''' </summary>
    Private Sub cboAdvZoomLevelFrom_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAdvZoomLevelFrom.SelectedValueChanged
        Try
            Me.cboAdvZoomLevelSelectedValueChanged(sender, e)

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, ddsErrContext)
        End Try

    End Sub

    ''' <summary>
    ''' Forwards to the shared handler, which is also wired to this event directly, so one change
    ''' reaches it by both paths.
    ''' </summary>
    Private Sub cboAdvZoomLevelTo_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAdvZoomLevelTo.SelectedValueChanged
        Try
            Me.cboAdvZoomLevelSelectedValueChanged(sender, e)

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, ddsErrContext)
        End Try

    End Sub

    ''' <summary>
    ''' Leaving To only cleans its text and re-evaluates OK; unlike From, it does not adjust the
    ''' other list.
    ''' </summary>
    Private Sub cboAdvZoomLevelTo_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAdvZoomLevelTo.Leave
        Try
            Me.CleanZoomValueGarbage(sender)

            Me.SetOkButton()

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, ddsErrContext)
        End Try

    End Sub

    Private Sub cboAdvZoomLevelFrom_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAdvZoomLevelFrom.Enter
        Try
            Me.SetOkButton()

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, ddsErrContext)
        End Try

    End Sub

    Private Sub cboAdvZoomLevelTo_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAdvZoomLevelTo.Enter
        Try
            Me.SetOkButton()

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, ddsErrContext)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds both lists on every entry and records the OK button's current state, which later
    ''' caps what SetOkButton may enable. It then loads either the fixed full range with the combos
    ''' locked, or the symbol's stored range with the combos editable.
    ''' </summary>
    Private Sub tabPageAdvZoomLevel_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabPageAdvZoomLevel.Enter
        Try
            'take the original value of Button
            Me.IsBtnOkEnabled = Me.btnOK.Enabled
            'each time reopens this dialog this list would be empty
            zoomValuesCollections = DDSPublicConstants.GetZoomValuesCollection()
            Me.cboAdvZoomLevelFrom.Items.Clear()
            Me.cboAdvZoomLevelTo.Items.Clear()
            Dim indEl As Integer
            For indEl = 0 To zoomValuesCollections.Count - 1
                Me.cboAdvZoomLevelFrom.Items.Add(zoomValuesCollections(indEl).ToString & "%")
                Me.cboAdvZoomLevelTo.Items.Add(zoomValuesCollections(indEl).ToString & "%")
            Next indEl
            ' The stored flag is compared with 1; any other value selects the range mode.
            Me.optDisplayAlways.Checked = Me.ObjPositionSymbol3.IsDisplayAlways = 1
            If (Me.optDisplayAlways.Checked) Then
                'when Display always is selected, Finish the preset to 5% - 2000%
                'Use Events to do it
                Me.cboAdvZoomLevelFrom.SelectedText = MIN_ZOOM_RANGE
                ' The From handler is called directly after setting its text so that cleanup and
                ' the OK check run at this point, instead of relying on the SelectedText
                ' assignment to raise the event.
                cboAdvZoomLevelFrom_SelectedValueChanged(Me.cboAdvZoomLevelFrom, Nothing)
                Me.cboAdvZoomLevelTo.SelectedText = MAX_ZOOM_RANGE
                'and disable controls,
                Me.DisableZoomLevelRangeControls()
            Else
                'when Display at Range is selected
                Me.optZoomLevel.Checked = True
                'enabled these controls
                Me.cboAdvZoomLevelFrom.Enabled = True
                Me.cboAdvZoomLevelTo.Enabled = True
                '...put the value in combo lists
                Me.cboAdvZoomLevelFrom.Text = Nothing
                Me.cboAdvZoomLevelTo.Text = Nothing
                Me.cboAdvZoomLevelFrom.SelectedText = Me.ObjPositionSymbol3.ZoomLevelFrom.ToString & "%"
                Me.cboAdvZoomLevelTo.SelectedText = Me.ObjPositionSymbol3.ZoomLevelTo.ToString & "%"

            End If


        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, ddsErrContext)
        End Try
    End Sub

    Private Sub DisableZoomLevelRangeControls()
        Try
            Me.cboAdvZoomLevelFrom.Enabled = False
            Me.cboAdvZoomLevelTo.Enabled = False
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the tab's state back to ObjPositionSymbol3: first trims both combo texts, then stores
    ''' the display mode as 1 or 0. In range mode, it also stores the numeric From and To values
    ''' when both texts are present. If either text is empty, the stored range keeps its previous
    ''' values.
    ''' </summary>
    Private Sub tabPageAdvZoomLevel_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabPageAdvZoomLevel.Leave
        Try
            FixNotValidZoomValue(Me.cboAdvZoomLevelFrom.Text)
            FixNotValidZoomValue(Me.cboAdvZoomLevelTo.Text)
            Me.ObjPositionSymbol3.IsDisplayAlways = CByte(IIf(Me.optDisplayAlways.Checked, 1, 0))
            If (Me.ObjPositionSymbol3.IsDisplayAlways) = 0 Then
                If (String.IsNullOrEmpty(Me.cboAdvZoomLevelFrom.Text) OrElse String.IsNullOrEmpty(Me.cboAdvZoomLevelTo.Text)) Then
                    Exit Sub
                End If
                ' CInt of the text without "%" throws on non-numeric input; the exception is
                ' reported by the Catch below.
                Me.ObjPositionSymbol3.ZoomLevelFrom = CInt(Me.cboAdvZoomLevelFrom.Text.Replace("%", ""))
                Me.ObjPositionSymbol3.ZoomLevelTo = CInt(Me.cboAdvZoomLevelTo.Text.Replace("%", ""))

            End If

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, ddsErrContext)
        End Try
    End Sub
End Class
End Namespace
