''' <summary>
''' The personalize dialog, opened from the variable screen.
''' </summary>
Public Class PersonalizeTests

    ''' <summary>
    ''' Returns the first row whose Text equals iText exactly; First throws
    ''' InvalidOperationException when no row matches, so a changed label or display mode fails the
    ''' test here rather than in a later assertion.
    ''' </summary>
    Private Shared Function Row(ByVal iList As ListView, ByVal iText As String) As ListViewItem
        Return iList.Items.Cast(Of ListViewItem).First(Function(lItem) lItem.Text = iText)
    End Function

    <Fact>
    Public Sub PersonalizedVariablesLeaveTheScreenWithTheirSelections()
        ' The personalized node keeps its InfoObject name on OK, though its selections are never reopened.
        Dim lContainer As BExVariables = NewContainer(DataFile("hierarchyDate=""20260101"" />", "hierarchyDate=""20260101"" personalized=""true""><value low=""ADMIN"" /></variable>"))
        Dim lScreen As BExVarScreen = OpenScreen(lContainer)
        Dim lLabels As New List(Of String)
        ' The margin is read inside the callback, while the dialog is still shown, and checked
        ' afterwards; the range 0 to 8 allows for the expected 4 px.
        Dim lRightMargin As Integer
        ' The callback is registered before the click that opens the dialog (cmdPersonalize
        ' further down), so it is ready when the dialog appears; every assertion that follows that
        ' click sees the dialog's final effect.
        WhenShown(Of BExVarPersonalize)(
            Sub(lDialog)
                ' The panels widen with the dialog as it scales to its font, as designed: 4 px of margin.
                lRightMargin = lDialog.ClientSize.Width - lDialog.pnlRight.Right
                ' TextKey makes rows read "Text [KEY]", which is the form the Row lookups below
                ' use, e.g. "Country [ZCOUNTRY]"; the other tests keep the default and look up
                ' "Country" alone.
                lDialog.BExTechTextDisplay1.SetDefaultMode(BExTechTextDisplay.DisplayMode.TextKey)
                Row(lDialog.ltvAvailableVariables, "Country [ZCOUNTRY]").Selected = True
                lDialog.cmdMoveRight.PerformClick()
                Row(lDialog.ltvPersonalizedVariables, "Sales Organization [ZSALESORG]").Selected = True
                ' This inner callback must be in place before cmdModifySelections is clicked.
                ' Unchecking 1000 and checking 2000 is what later yields "Sales Org. America" in
                ' the labels and "I EQ 2000" in the container.
                WhenShown(Of SelUIDialog)(Sub(lSelector)
                                              ' Single throws if the selector holds more than one
                                              ' ListView, or if more than one row carries the same
                                              ' value text.
                                              AllControls(lSelector).OfType(Of ListView).Single().Items.Cast(Of ListViewItem).Single(Function(lItem) lItem.Text = "1000").Checked = False
                                              AllControls(lSelector).OfType(Of ListView).Single().Items.Cast(Of ListViewItem).Single(Function(lItem) lItem.Text = "2000").Checked = True
                                              ButtonNamed(lSelector, "OK").PerformClick()
                                          End Sub)
                lDialog.cmdModifySelections.PerformClick()
                ' The labels are taken after both edits but before OK, pairing each variable's
                ' text with its value column, SubItems(1).
                lLabels.AddRange(lDialog.ltvPersonalizedVariables.Items.Cast(Of ListViewItem).Select(Function(lItem) lItem.Text & "=" & lItem.SubItems(1).Text))
                ' With this unchecked, the screen stops listing "Country(*)" after OK, while
                ' variables that are not personalized, such as Calendar Year Interval, stay on it.
                lDialog.chkShowInVarScreen.Checked = False
                lDialog.cmdOk.PerformClick()
            End Sub)
        lScreen.cmdPersonalize.PerformClick()
        Assert.InRange(lRightMargin, 0, 8)
        ' Sorting the labels first keeps the assertion from depending on the order of the list's
        ' rows.
        Assert.Equal({"Cost Center Hierarchy Node [ZCCNODE]=Administration", "Country [ZCOUNTRY]=Germany", "Sales Organization [ZSALESORG]=Sales Org. America"}, lLabels.OrderBy(Function(lText) lText).ToArray())
        Assert.Equal(BExVariable.VariablePersonalization.Personalized, CType(lContainer.SingleVariables("ZCOUNTRY"), BExVariable).Personalized)
        Assert.Equal("I EQ 2000", Values(lContainer, "ZSALESORG"))
        Assert.Equal("0HIER_NODE", CType(lContainer.SingleVariables("ZCCNODE"), BExVariable).VariableValues.Cast(Of BExValue).Single().GetValue.HighInt)
        Assert.DoesNotContain("Country(*)", Labels(lScreen))
        Assert.Contains("Calendar Year Interval", Labels(lScreen))
        lScreen.Close()
    End Sub

    <Fact>
    Public Sub MovingBackUnpersonalizesAndTheScreenShowsTheVariableAgain()
        Dim lContainer As BExVariables = NewContainer(DataFile())
        Dim lScreen As BExVarScreen = OpenScreen(lContainer)
        WhenShown(Of BExVarPersonalize)(Sub(lDialog)
                                            ' In this data the first personalized row is
                                            ' ZSALESORG, as the assertions below expect.
                                            lDialog.ltvPersonalizedVariables.Items(0).Selected = True
                                            lDialog.cmdMoveLeft.PerformClick()
                                            lDialog.cmdOk.PerformClick()
                                        End Sub)
        lScreen.cmdPersonalize.PerformClick()
        Assert.Equal(BExVariable.VariablePersonalization.NotPersonalized, CType(lContainer.SingleVariables("ZSALESORG"), BExVariable).Personalized)
        ' Once it is moved back, the variable gets a dropdown on the screen again, showing its
        ' value "Sales Org. Europe".
        Assert.Equal("Sales Org. Europe", Shown(Dropdown(lScreen, "ZSALESORG")))
        lScreen.Close()
    End Sub

    <Fact>
    Public Sub TypedTextRowsAreEditedInPlaceAndPersonalizedWithTheTypedValue()
        Dim lContainer As BExVariables = NewContainer(DataFile())
        Dim lScreen As BExVarScreen = OpenScreen(lContainer)
        Dim lModifyOnDate, lModifyOnCountry As Boolean
        Dim lTips As String = Nothing
        WhenShown(Of BExVarPersonalize)(
            Sub(lDialog)
                ' Both tooltips are read while the dialog is open and joined with "|", so one
                ' assertion after it closes can check them.
                lTips = lDialog.ttpPersonalizeVariables.GetToolTip(lDialog.cmdMoveLeft) & "|" & lDialog.ttpPersonalizeVariables.GetToolTip(lDialog.cmdMoveRight)
                Row(lDialog.ltvAvailableVariables, "Country").Selected = True
                lDialog.cmdMoveRight.PerformClick()
                Row(lDialog.ltvAvailableVariables, "Key Date").Selected = True
                lDialog.cmdMoveRight.PerformClick()
                Dim lDateRow As ListViewItem = Row(lDialog.ltvPersonalizedVariables, "Key Date")
                lDateRow.Selected = True
                ' Modify Selections is disabled for the typed-text Key Date row and enabled for
                ' the Country row; the two flags are asserted after the dialog closes.
                lModifyOnDate = lDialog.cmdModifySelections.Enabled
                Row(lDialog.ltvPersonalizedVariables, "Country").Selected = True
                lModifyOnCountry = lDialog.cmdModifySelections.Enabled
                ' X lies 10 px past the description column's width, so the press lands in the
                ' value column, and Y is 2 px inside the date row's bounds. Together with the
                ' double-click that follows, this opens the in-place editor txtValue on that cell.
                Raise(lDialog.ltvPersonalizedVariables, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, lDialog.clhPersVarDesc.Width + 10, lDateRow.Bounds.Y + 2, 0))
                Raise(lDialog.ltvPersonalizedVariables, "OnDoubleClick", EventArgs.Empty)
                Assert.True(lDialog.txtValue.Visible)
                Assert.Equal("20261215", lDialog.txtValue.Text)
                lDialog.txtValue.Text = "20270101"
                ' Enter commits the typed text to the row's value column, which the next assertion
                ' reads.
                Raise(lDialog.txtValue, "OnKeyPress", New KeyPressEventArgs(ChrW(Keys.Enter)))
                Assert.Equal("20270101", lDateRow.SubItems(1).Text)
                lDialog.cmdOk.PerformClick()
            End Sub)
        lScreen.cmdPersonalize.PerformClick()
        Assert.Equal("Move Personalized Variable to Available Variable Collection|Move Selected Variable to Personalized Variable Collection", lTips)
        Assert.False(lModifyOnDate)
        Assert.True(lModifyOnCountry)
        Dim lDate As BExVariable = CType(lContainer.SingleVariables("ZKEYDATE"), BExVariable)
        Assert.Equal(BExVariable.VariablePersonalization.Personalized, lDate.Personalized)
        ' The typed date ends up as the low value of the variable's single value after OK.
        Assert.Equal("20270101", lDate.VariableValues.Cast(Of BExValue).Single().GetValue.LowInt)
        lScreen.Close()
    End Sub
End Class
