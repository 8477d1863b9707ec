' Stand-in for the value selector module's controls (com.sap.bi.et.selector and its BExSelectorDialog): the value
' dropdown of the variable screen and the selector dialog. Values come from the query server stand-in.
Imports com.sap.bi.et.analyzer.api
Imports com.sap.bi.et.selector.api
Imports com.sap.bi.et.selector.BExSelectorDialog

Namespace com.sap.bi.et.selector

    ''' <summary>
    ''' A text field showing the selections in the context's display format, and a button that opens value help.
    ''' When editable, typed values such as "A;B;C - D" become the selections.
    ''' </summary>
    Public Class SelUICtrlDDBox
        Inherits UserControl
        Implements ISelSelector

        Private WithEvents pText As New EntryBox
        Private WithEvents pButton As New Button With {.Text = "...", .Dock = DockStyle.Right, .Width = 24, .Font = New Font(FontFamily.GenericSansSerif, 6)}
        Private pContext As SelContext
        Private pSelections As ISelFullSelectedValues = New SelSelectedValues("")
        Private pShownText As String = ""

        ''' <summary>Raised before value help or typed values need the context.</summary>
        Public Event ContextNeeded(ByVal iSender As Object)
        Public Event SelectionChanged(ByVal iSender As Object)

        ''' <summary>A text box that keeps Enter for itself, so Enter takes the typed values.</summary>
        Private Class EntryBox
            Inherits TextBox
            Protected Overrides Function IsInputKey(ByVal iKeyData As Keys) As Boolean
                Return iKeyData = Keys.Enter OrElse MyBase.IsInputKey(iKeyData)
            End Function
        End Class

        Public Sub New()
            pText.Dock = DockStyle.Fill
            pText.ReadOnly = True
            Controls.Add(pText)
            Controls.Add(pButton)
            Height = 21
        End Sub

        Public Property IsEditable() As Boolean
            Get
                Return Not pText.ReadOnly
            End Get
            Set(ByVal Value As Boolean)
                pText.ReadOnly = Not Value
            End Set
        End Property

        Public Property SelectorContext() As SelContext Implements ISelSelector.SelectorContext
            Get
                Return pContext
            End Get
            Set(ByVal Value As SelContext)
                pContext = Value
                OnSelectionChanged()
            End Set
        End Property

        Public Property Selections() As ISelFullSelectedValues Implements ISelSelector.Selections
            Get
                Return pSelections
            End Get
            Set(ByVal Value As ISelFullSelectedValues)
                pSelections = Value
                OnSelectionChanged()
            End Set
        End Property

        Public Sub ChangeDisplayFormat(ByVal iFormat As SELTPresentation)
            pContext.DisplayFormat = iFormat
            ShowSelections()
        End Sub

        ''' <summary>
        ''' Shows the selections and reports the change; nothing is reported before there is a context.
        ''' </summary>
        Private Sub OnSelectionChanged()
            ShowSelections()
            If pContext IsNot Nothing Then RaiseEvent SelectionChanged(Me)
        End Sub

        Private Sub ShowSelections()
            If pContext Is Nothing OrElse pSelections Is Nothing Then Return
            pShownText = SelValueHelp.FormatSelections(pSelections, pContext.DisplayFormat)
            pText.Text = pShownText
        End Sub

        ''' <summary>
        ''' The display format may be set on the context directly; the field shows it once it is created.
        ''' </summary>
        Protected Overrides Sub OnHandleCreated(ByVal iEventArgs As EventArgs)
            MyBase.OnHandleCreated(iEventArgs)
            ShowSelections()
        End Sub

        ''' <summary>
        ''' Value help: the owner hands over a fresh context, then the selector dialog opens on it.
        ''' </summary>
        Private Sub pButton_Click(ByVal iSender As Object, ByVal iEventArgs As EventArgs) Handles pButton.Click
            If Not RefreshContext() Then Return
            Dim lDialog As New SelUIDialog With {.SelectorContext = pContext, .Selections = pSelections}
            If lDialog.ShowSelector() Then Selections = lDialog.Selections
        End Sub

        Private Sub pText_KeyDown(ByVal iSender As Object, ByVal iEventArgs As KeyEventArgs) Handles pText.KeyDown
            If iEventArgs.KeyCode = Keys.Enter Then TakeTypedValues()
        End Sub

        Private Sub pText_Leave(ByVal iSender As Object, ByVal iEventArgs As EventArgs) Handles pText.Leave
            TakeTypedValues()
        End Sub

        Private Sub TakeTypedValues()
            Dim lTyped As String = pText.Text
            If pText.ReadOnly OrElse lTyped = pShownText Then Return
            If Not RefreshContext() Then Return
            Selections = SelValueHelp.Parse(lTyped, pContext)
        End Sub

        ''' <summary>
        ''' Asks the owner for a fresh context. False when its answer brings none, as when the owner's server call
        ''' failed: then the query server is not asked again.
        ''' </summary>
        Private Function RefreshContext() As Boolean
            Dim lOldContext As SelContext = pContext
            RaiseEvent ContextNeeded(Me)
            Return pContext IsNot lOldContext
        End Function
    End Class

    ''' <summary>
    ''' Formatting, parsing and limits shared by the dropdown and the selector dialog.
    ''' </summary>
    Friend NotInheritable Class SelValueHelp

        ''' <summary>
        ''' "A;B;C - D": single values joined by ";", ranges as "low - high", each in the display format.
        ''' </summary>
        Friend Shared Function FormatSelections(ByVal iSelections As ISelFullSelectedValues, ByVal iFormat As SELTPresentation) As String
            Dim lParts As New List(Of String)
            For Each lValue As ISelFullSelectedValue In iSelections
                Dim lPart As String = FormatValue(If(lValue.ValueLowExtNC, lValue.ValueLowIntNC), lValue.ValueLowText, iFormat)
                If lValue.ValueOperator = "BT" Then lPart = lPart & " - " & FormatValue(If(lValue.ValueHighExtNC, lValue.ValueHighIntNC), lValue.ValueHighText, iFormat)
                If lPart <> "" Then lParts.Add(lPart)
            Next
            Return String.Join(";", lParts)
        End Function

        ''' <summary>
        ''' Key, text, "[key] text" or "text [key]"; text when undefined, and the key alone when there is no text.
        ''' </summary>
        Friend Shared Function FormatValue(ByVal iKey As String, ByVal iText As String, ByVal iFormat As SELTPresentation) As String
            If String.IsNullOrEmpty(iText) OrElse iFormat = SELTPresentation.SEL_TPRESP_KEY Then Return If(iKey, "")
            Select Case iFormat
                Case SELTPresentation.SEL_TPRESP_KEY_TEXT
                    Return "[" & iKey & "] " & iText
                Case SELTPresentation.SEL_TPRESP_TEXT_KEY
                    Return iText & " [" & iKey & "]"
            End Select
            Return iText
        End Function

        ''' <summary>
        ''' Typed values: parts split by ";", "low - high" a range (I/BT), anything else a value (I/EQ). A part is a key,
        ''' a text of the InfoObject, or either display form with the key in brackets.
        ''' </summary>
        Friend Shared Function Parse(ByVal iText As String, ByVal iContext As SelContext) As ISelFullSelectedValues
            Dim lSelections As ISelFullSelectedValues = New SelSelectedValues("typed")
            For Each lPart As String In iText.Split(";"c)
                If lPart.Trim() = "" Then Continue For
                Dim lBounds() As String = lPart.Split(New String() {" - "}, 2, StringSplitOptions.None)
                Dim lValue As ISelFullSelectedValue = NewValue(iContext, KeyOf(lBounds(0), iContext), If(lBounds.Length = 2, KeyOf(lBounds(1), iContext), Nothing))
                lSelections.Add(lValue)
            Next
            Return lSelections
        End Function

        Private Shared Function KeyOf(ByVal iPart As String, ByVal iContext As SelContext) As String
            Dim lPart As String = iPart.Trim()
            Dim lMatch As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(lPart, "^\[(.+?)\]|\[(.+?)\]$")
            If lMatch.Success Then Return lMatch.Groups(1).Value & lMatch.Groups(2).Value
            Dim lHeldValues As ArrayList = HeldValues(iContext)
            For Each lHeld As String() In lHeldValues
                If lHeld(0) = lPart Then Return lPart
            Next
            For Each lHeld As String() In lHeldValues
                If String.Equals(lHeld(1), lPart, StringComparison.CurrentCultureIgnoreCase) Then Return lHeld(0)
            Next
            Return lPart
        End Function

        ''' <summary>
        ''' The values the query server holds for the context's InfoObject, each {key, text, node InfoObject}.
        ''' </summary>
        Friend Shared Function HeldValues(ByVal iContext As SelContext) As ArrayList
            If BExQueryServer.Active Is Nothing Then Return New ArrayList
            Return If(BExQueryServer.Active.InfoObjectValues(iContext.SelectionObject.TechName), New ArrayList)
        End Function

        ''' <summary>
        ''' An I/EQ value, or an I/BT range when iHigh is given, with key, external key and text filled.
        ''' </summary>
        Friend Shared Function NewValue(ByVal iContext As SelContext, ByVal iLow As String, ByVal iHigh As String) As ISelFullSelectedValue
            Dim lValue As ISelFullSelectedValue = iContext.Selections.CreateSelectedValue
            lValue.ValueSign = "I"
            lValue.ValueOperator = If(iHigh Is Nothing, "EQ", "BT")
            lValue.InfoObjectName = iContext.SelectionObject.TechName
            lValue.LowFlag = SELTLowHighFlag.FlagSet
            lValue.ValueLowInt = iLow
            lValue.ValueLowIntNC = iLow
            lValue.ValueLowExt = iLow
            lValue.ValueLowExtNC = iLow
            For Each lHeld As String() In HeldValues(iContext)
                If lHeld(0) = iLow Then
                    lValue.ValueLowText = lHeld(1)
                    lValue.NodeIObjName = lHeld(2)
                End If
                If lHeld(0) = iHigh Then lValue.ValueHighText = lHeld(1)
            Next
            If iHigh IsNot Nothing Then
                lValue.HighFlag = SELTLowHighFlag.FlagSet
                lValue.ValueHighInt = iHigh
                lValue.ValueHighIntNC = iHigh
                lValue.ValueHighExt = iHigh
                lValue.ValueHighExtNC = iHigh
            End If
            Return lValue
        End Function

        ''' <summary>
        ''' Nothing when the selections keep within the attribute's value, range and node multiplicities, else what
        ''' is exceeded. ONE and ZERO_ONE allow one, ZERO_MORE any number.
        ''' </summary>
        Friend Shared Function CheckMultiplicity(ByVal iSelections As ISelFullSelectedValues, ByVal iAttribute As ISelAttribute) As String
            Dim lValues, lRanges, lNodes As Integer
            For Each lValue As ISelFullSelectedValue In iSelections
                If lValue.ValueOperator = "BT" Then
                    lRanges += 1
                ElseIf Not String.IsNullOrEmpty(lValue.NodeIObjName) Then
                    lNodes += 1
                Else
                    lValues += 1
                End If
            Next
            If lValues > Limit(iAttribute.ValueMultiplicity) Then Return "Select at most one value."
            If lRanges > Limit(iAttribute.RangeMultiplicity) Then Return "Select at most one range."
            If lNodes > Limit(iAttribute.HierMultiplicity) Then Return "Select at most one node."
            Return Nothing
        End Function

        Private Shared Function Limit(ByVal iMultiplicity As SELTMultiplicity) As Integer
            Return If(iMultiplicity = SELTMultiplicity.ZERO_MORE, Integer.MaxValue, 1)
        End Function
    End Class

End Namespace

Namespace com.sap.bi.et.selector.BExSelectorDialog

    ''' <summary>
    ''' A modal dialog listing the values the query server holds for the context's InfoObject (at most MaxRows),
    ''' with a field for ranges and other typed values; OK keeps the picks within the context's multiplicities.
    ''' </summary>
    Public Class SelUIDialog
        Inherits Form

        Private ReadOnly pList As New ListView With {.CheckBoxes = True, .View = View.Details, .FullRowSelect = True, .Location = New Point(8, 28), .Size = New Size(364, 200)}
        Private ReadOnly pTyped As New TextBox With {.Location = New Point(8, 254), .Size = New Size(364, 20)}
        Private ReadOnly pError As New Label With {.Location = New Point(8, 282), .Size = New Size(364, 18), .ForeColor = Color.Red}
        Private WithEvents pOk As New Button With {.Text = "OK", .Location = New Point(212, 306), .Size = New Size(76, 24)}
        Private ReadOnly pCancel As New Button With {.Text = "Cancel", .Location = New Point(296, 306), .Size = New Size(76, 24), .DialogResult = DialogResult.Cancel}

        Public Property SelectorContext() As SelContext
        Public Property Selections() As ISelFullSelectedValues

        Public Sub New()
            Text = "Select Values"
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Size(380, 338)
            AcceptButton = pOk
            CancelButton = pCancel
            pList.Columns.Add("Key", 120)
            pList.Columns.Add("Text", 220)
            Controls.AddRange(New Control() {New Label With {.Name = "lblInfoObject", .Location = New Point(8, 8), .Size = New Size(364, 18)}, pList,
                                             New Label With {.Text = "Ranges and other values (A;B;C - D):", .Location = New Point(8, 236), .Size = New Size(364, 18)},
                                             pTyped, pError, pOk, pCancel})
        End Sub

        ''' <summary>
        ''' Lists the values with the current selections ticked or typed; True when the user confirms with OK.
        ''' </summary>
        Public Function ShowSelector() As Boolean
            Controls("lblInfoObject").Text = SelectorContext.SelectionObject.TechName & If(String.IsNullOrEmpty(SelectorContext.HierarchyName), "", " (" & SelectorContext.HierarchyName & ")")
            Dim lTyped As ISelFullSelectedValues = New SelSelectedValues("typed")
            Dim lChecked As New List(Of String)
            For Each lValue As ISelFullSelectedValue In Selections
                If lValue.ValueOperator = "EQ" AndAlso lValue.ValueSign = "I" Then lChecked.Add(lValue.ValueLowExtNC) Else lTyped.Add(lValue)
            Next
            For Each lHeld As String() In SelValueHelp.HeldValues(SelectorContext)
                If pList.Items.Count >= SelectorContext.SelectionObject.MaxRows Then Exit For
                Dim lItem As ListViewItem = pList.Items.Add(lHeld(0))
                lItem.SubItems.Add(lHeld(1))
                lItem.Checked = lChecked.Remove(lHeld(0))
            Next
            For Each lKey As String In lChecked
                lTyped.Add(SelValueHelp.NewValue(SelectorContext, lKey, Nothing))
            Next
            pTyped.Text = SelValueHelp.FormatSelections(lTyped, SELTPresentation.SEL_TPRESP_KEY)
            Return ShowDialog() = DialogResult.OK
        End Function

        Private Sub pOk_Click(ByVal iSender As Object, ByVal iEventArgs As EventArgs) Handles pOk.Click
            Dim lSelections As ISelFullSelectedValues = New SelSelectedValues("picked")
            For Each lItem As ListViewItem In pList.CheckedItems
                lSelections.Add(SelValueHelp.NewValue(SelectorContext, lItem.Text, Nothing))
            Next
            For Each lValue As ISelFullSelectedValue In SelValueHelp.Parse(pTyped.Text, SelectorContext)
                lSelections.Add(lValue)
            Next
            pError.Text = SelValueHelp.CheckMultiplicity(lSelections, SelectorContext.SelectionObject)
            If pError.Text <> "" Then Return
            Selections = lSelections
            DialogResult = DialogResult.OK
        End Sub
    End Class

End Namespace
