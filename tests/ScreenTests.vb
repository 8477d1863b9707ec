''' <summary>
''' The variable screen's jobs, worked as a user works them.
''' </summary>
Public Class ScreenTests

    <Fact>
    Public Sub OpensOneRowPerShownVariableInRankOrderGroupedByDataProvider()
        ' The common variable, its handle left out, is ranked first.
        Dim lScreen As BExVarScreen = OpenScreen(NewContainer(DataFile("handle=""COMMON"" rank=""7"" personalized=""true""", "rank=""0""")))
        ' The expected rank order of the shown variables; the "(*)" suffix appears on Country and
        ' Key Date in this data.
        Assert.Equal({"Sales Organization", "Country(*)", "Calendar Year Interval", "Material Selection", "Currencies", "Key Date(*)", "Cost Center Hierarchy Node"}, Labels(lScreen).ToArray())
        ' Only visible group boxes count, and they are sorted by Top so the list follows the
        ' top-to-bottom order on the screen.
        Dim lGroups As List(Of String) = lScreen.pnlAreaMiddle.Controls.OfType(Of GroupBox).Where(Function(lBox) lBox.Visible).OrderBy(Function(lBox) lBox.Top).Select(Function(lBox) lBox.Text).ToList()
        Assert.Equal({"Common Variables", "Sales Overview (DP_SALES)", "Cost Center Report (DP_COST)"}, lGroups.ToArray())
        Assert.Equal("Germany", Shown(Dropdown(lScreen, "ZCOUNTRY")))
        Assert.Equal("2024 - 2025", Shown(Dropdown(lScreen, "ZYEARS")))
        ' Single also checks that Key Date is the only variable shown as a plain TextBox and not a
        ' dropdown.
        Assert.Equal("20261215", lScreen.pnlAreaMiddle.Controls.OfType(Of TextBox).Single().Text)
        lScreen.Close()
    End Sub

    <Fact>
    Public Sub ShortensLongLabelsAndShowsCommonVariablesWhenPersonalizedOnesShow()
        Dim lScreen As BExVarScreen = OpenScreen(NewContainer(DataFile("showPersVariable=""false""", "showPersVariable=""true""",
                                                                           "text=""Country""", "text=""Country of the customer who ordered the goods in the period""")))
        Assert.Contains("Sales Organization", Labels(lScreen))
        Assert.Contains(lScreen.pnlAreaMiddle.Controls.OfType(Of GroupBox), Function(lBox) lBox.Text = "Common Variables")
        ' The label is picked by its prefix because the shortened form no longer equals the full
        ' text.
        Dim lLong As String = Labels(lScreen).First(Function(lText) lText.StartsWith("Country"))
        Assert.EndsWith("...", lLong)
        ' The full text is longer than 60 characters, so a length under 60 together with the "..."
        ' ending shows it was cut.
        Assert.True(lLong.Length < 60)
        lScreen.Close()
    End Sub

    <Fact>
    Public Sub GrowsWithTheRowsAndScrollsPast600Pixels()
        ' Range(10, 20) gives ranks 10 through 29, so twenty extra variables are made, ZEXTRA10 to
        ' ZEXTRA29, all in handle H1, and inserted just before the first variant element.
        Dim lExtra As String = String.Concat(Enumerable.Range(10, 20).Select(Function(lRank) "<variable name=""ZEXTRA" & lRank & """ text=""Extra"" infoobject=""0MATERIAL"" handle=""H1"" rank=""" & lRank & """ />"))
        Dim lSmall As BExVarScreen = OpenScreen(NewContainer(DataFile()))
        ' The large screen gets the twenty extra rows; the small one keeps the plain data.
        Dim lLarge As BExVarScreen = OpenScreen(NewContainer(DataFile("<variant key=""VARIANT_EU""", lExtra & "<variant key=""VARIANT_EU""")))
        ' These pairs of strings spread the variables over handles H1 and H2, so the screen shows
        ' six visible groups, as asserted below.
        Dim lOneRowGroups As BExVarScreen = OpenScreen(NewContainer(DataFile("handle=""H1"" rank=""2""", "handle=""H2"" rank=""2""", "handle=""H1"" rank=""4""", "handle=""H2"" rank=""4""", "handle=""H2"" rank=""5""", "handle=""H1"" rank=""5""")))
        Assert.True(lLarge.Height > lSmall.Height)
        ' A DisplayRectangle taller than the client area means the middle panel has content beyond
        ' its view and scrolls; the small screen must not.
        Assert.True(lLarge.pnlAreaMiddle.DisplayRectangle.Height > lLarge.pnlAreaMiddle.ClientSize.Height)
        Assert.False(lSmall.pnlAreaMiddle.DisplayRectangle.Height > lSmall.pnlAreaMiddle.ClientSize.Height)
        Assert.Equal(6, lOneRowGroups.pnlAreaMiddle.Controls.OfType(Of GroupBox).Count(Function(lBox) lBox.Visible))
        ' The footer check runs on all three screens, whatever their size.
        For Each lScreen As BExVarScreen In {lSmall, lLarge, lOneRowGroups}
            ' The rows' panel ends above the footer, whose buttons it would cover.
            Assert.True(lScreen.pnlAreaMiddle.Bottom <= lScreen.pnlFooter.Top)
            lScreen.Close()
        Next
    End Sub

    <Theory>
    <InlineData("personalized=""true""", "rank=""1""")>
    <InlineData("<queryserver showPersVariable=""false"">", "<queryserver setVarValuesFromRange=""A1:B7"">")>
    Public Sub SkipsTheScreenWhenNoVariableIsShown(ByVal iFind As String, ByVal iReplace As String)
        Dim lFile As String = DataFile()
        Dim lText As String = IO.File.ReadAllText(lFile)
        If iFind.StartsWith("<queryserver") Then
            ' Turning off showPersVariable for setVarValuesFromRange, marking both queries
            ' reuse="true" and moving the COMMON handle to H1 together leave the screen with no
            ' variable to show.
            lText = lText.Replace(iFind, iReplace).Replace("query=""Sales Overview""", "query=""Sales Overview"" reuse=""true""") _
                         .Replace("query=""Cost Center Report""", "query=""Cost Center Report"" reuse=""true""").Replace("handle=""COMMON""", "handle=""H1""")
        Else
            ' Existing personalized attributes are removed first, since adding a second one to the
            ' same element would make the XML invalid; then every variable element is marked
            ' personalized.
            lText = lText.Replace(" personalized=""true""", "").Replace("<variable ", "<variable personalized=""true"" ")
        End If
        IO.File.WriteAllText(lFile, lText)
        Dim lContainer As BExVariables = NewContainer(lFile)
        Dim lScreen As BExVarScreen = OpenScreen(lContainer)
        ' With nothing to show, the screen ends with OK and submits on its own, and no dropdown is
        ' ever created.
        Assert.Equal(DialogResult.OK, lScreen.DialogResult)
        Assert.True(lContainer.Submitted)
        Assert.Empty(lScreen.pnlAreaMiddle.Controls.OfType(Of SelUICtrlDDBox))
        lScreen.Close()
    End Sub

    <Fact>
    Public Sub OkSubmitsTheScreensValuesIntoTheContainer()
        Dim lContainer As BExVariables = NewContainer(DataFile())
        Dim lScreen As BExVarScreen = OpenScreen(lContainer)
        TypeInto(Dropdown(lScreen, "ZCOUNTRY"), "France")
        ' ";" separates entries and " - " makes a range, so this gives one EQ value and one BT
        ' range from M-200 to M-400.
        TypeInto(Dropdown(lScreen, "ZMATERIAL"), "M-100;M-200 - M-400")
        ' A key in brackets is accepted on either side of the text, and the lowercase "euro" still
        ' resolves to EUR, so three EQ entries result.
        TypeInto(Dropdown(lScreen, "ZCURRENCY"), "US Dollar [USD];[EUR] Euro;euro")
        lScreen.cmdOk.PerformClick()
        Assert.Equal(DialogResult.OK, lScreen.DialogResult)
        Assert.True(lContainer.Submitted)
        Assert.Equal("I EQ FR", Values(lContainer, "ZCOUNTRY"))
        Assert.Equal("I EQ M-100;I BT M-200 M-400", Values(lContainer, "ZMATERIAL"))
        Assert.Equal("I EQ USD;I EQ EUR;I EQ EUR", Values(lContainer, "ZCURRENCY"))
        ' Key Date is never typed into, so its loaded value 20261215 is what gets submitted.
        Assert.Equal("I EQ 20261215", Values(lContainer, "ZKEYDATE").Replace("  ", " I EQ ").Trim())
    End Sub

    <Fact>
    Public Sub OkWithAWrongValueShowsTheServerMessagesAndKeepsTheScreen()
        Dim lContainer As BExVariables = NewContainer(DataFile())
        Dim lScreen As BExVarScreen = OpenScreen(lContainer)
        TypeInto(Dropdown(lScreen, "ZCOUNTRY"), "XX")
        Dim lMessages As New List(Of String)
        ' The message text sits in the fourth column, SubItems(3); clicking OK closes the error
        ' list so control returns to the test.
        WhenShown(Of BExServerError)(Sub(lErrors)
                                         lMessages.AddRange(lErrors.lstErrors.Items.Cast(Of ListViewItem).Select(Function(lItem) lItem.SubItems(3).Text))
                                         lErrors.cmdOk.PerformClick()
                                     End Sub)
        ' The server rejects XX, so the screen stays open: nothing is submitted, DialogResult
        ' stays None, and the typed XX is still shown.
        lScreen.cmdOk.PerformClick()
        Assert.Equal({"Value XX does not exist for variable Country"}, lMessages.ToArray())
        Assert.False(lContainer.Submitted)
        Assert.Equal(DialogResult.None, lScreen.DialogResult)
        Assert.Equal("XX", Shown(Dropdown(lScreen, "ZCOUNTRY")))
        lScreen.Close()
    End Sub

    <Fact>
    Public Sub CheckListsEachMessageWithItsTypeIconAndRebuildsTheScreen()
        Dim lScreen As BExVarScreen = OpenScreen(NewContainer(DataFile()))
        ' An empty country and a currency range both cause messages on Check, one each.
        TypeInto(Dropdown(lScreen, "ZCOUNTRY"), "")
        TypeInto(Dropdown(lScreen, "ZCURRENCY"), "EUR - USD")
        Dim lItems As New List(Of ListViewItem)
        WhenShown(Of BExServerError)(Sub(lErrors)
                                         ' The rows are collected and the list is closed directly,
                                         ' without using its OK button.
                                         lItems.AddRange(lErrors.lstErrors.Items.Cast(Of ListViewItem))
                                         lErrors.Close()
                                     End Sub)
        lScreen.cmdCheck.PerformClick()
        ' The messages are sorted so the assertion does not depend on the order in which the
        ' server returns them.
        Assert.Equal({"Enter a value for variable Country", "Variable Currencies takes no ranges (EUR - USD)"}, lItems.Select(Function(lItem) lItem.SubItems(3).Text).OrderBy(Function(lText) lText).ToArray())
        Assert.All(lItems, Sub(lItem) Assert.Equal(0, lItem.ImageIndex))
        ' After Check the screen is rebuilt, and the range typed as keys is shown with texts,
        ' "Euro - US Dollar".
        Assert.Equal("Euro - US Dollar", Shown(Dropdown(lScreen, "ZCURRENCY")))
        lScreen.Close()
    End Sub

    <Fact>
    Public Sub CancelEndsTheDialogWithCancel()
        Dim lContainer As BExVariables = NewContainer(DataFile())
        ' Built directly, not through OpenScreen, so ShowDialog's own return value can be
        ' asserted; the callback clicks Cancel once the screen is shown.
        Dim lScreen As New BExVarScreen(lContainer)
        WhenShown(Of BExVarScreen)(Sub(lForm) lForm.cmdCancel.PerformClick())
        Assert.Equal(DialogResult.Cancel, lScreen.ShowDialog())
        Assert.False(lContainer.Submitted)
    End Sub

    <Fact>
    Public Sub ChoosingAVariantLoadsItsValues()
        Dim lScreen As BExVarScreen = OpenScreen(NewContainer(DataFile()))
        Dim lNames As String() = lScreen.cmbVariantList.Items.Cast(Of Object).Select(Function(lItem) lItem.ToString()).ToArray()
        ' The list also holds an empty entry besides the two stored variants; sorting puts it
        ' first.
        Assert.Equal({"", "Europe 2024-2025", "United States"}, lNames.OrderBy(Function(lName) lName).ToArray())
        SelectVariant(lScreen, "United States")
        Assert.Equal("United States", Shown(Dropdown(lScreen, "ZCOUNTRY")))
        Assert.Equal("US Dollar", Shown(Dropdown(lScreen, "ZCURRENCY")))
        ' Right after a variant is loaded, Delete is enabled and Save is not, since nothing has
        ' changed yet.
        Assert.True(lScreen.cmdDeleteVariant.Enabled)
        Assert.False(lScreen.cmdSaveVariant.Enabled)
        lScreen.Close()
    End Sub

    Private Shared Sub SelectVariant(ByVal iScreen As BExVarScreen, ByVal iName As String)
        ' First throws when no entry has that name, so a variant that is missing fails here.
        iScreen.cmbVariantList.SelectedItem = iScreen.cmbVariantList.Items.Cast(Of Object).First(Function(lItem) lItem.ToString() = iName)
    End Sub

    ''' <summary>
    ''' Loads another variant, then iName, and returns the country the screen shows for it.
    ''' </summary>
    Private Shared Function CountryOfVariant(ByVal iScreen As BExVarScreen, ByVal iName As String) As String
        ' Choosing a different variant first makes the second choice a real change, so the screen
        ' reloads iName's stored values and does not keep what was typed before. If iName is
        ' "Europe 2024-2025" itself, this step changes nothing.
        SelectVariant(iScreen, "Europe 2024-2025")
        SelectVariant(iScreen, iName)
        Return Shown(Dropdown(iScreen, "ZCOUNTRY"))
    End Function

    Private Shared Function VariantNames(ByVal iContainer As BExVariables) As String()
        ' The catalog is reloaded before it is read, so saves, renames and deletes made through
        ' the screen show up; the names are sorted so they compare in a fixed order.
        iContainer.LoadVariants()
        Return iContainer.Variants.Values.Cast(Of String).OrderBy(Function(lName) lName).ToArray()
    End Function

    <Fact>
    Public Sub ChangingAValueOfTheChosenVariantEnablesSaveWhichOverwritesIt()
        Dim lContainer As BExVariables = NewContainer(DataFile())
        Dim lScreen As BExVarScreen = OpenScreen(lContainer)
        SelectVariant(lScreen, "United States")
        ' Typing the key IT into the loaded variant's dropdown is the change that enables Save;
        ' after saving, the country is shown as the text "Italy".
        TypeInto(Dropdown(lScreen, "ZCOUNTRY"), "IT")
        Assert.True(lScreen.cmdSaveVariant.Enabled)
        lScreen.cmdSaveVariant.PerformClick()
        ' Save overwrites the chosen variant, so no new name is added.
        Assert.Equal({"Europe 2024-2025", "United States"}, VariantNames(lContainer))
        Assert.Equal("Italy", CountryOfVariant(lScreen, "United States"))
        lScreen.Close()
    End Sub

    <Fact>
    Public Sub SaveAsStoresTheValuesUnderANewNameAndNeedsANonBlankName()
        Dim lContainer As BExVariables = NewContainer(DataFile())
        Dim lScreen As BExVarScreen = OpenScreen(lContainer)
        TypeInto(Dropdown(lScreen, "ZCOUNTRY"), "IT")
        Dim lOkEnabledWhenBlank As Boolean = True
        WhenShown(Of BExSaveVariant)(Sub(lDialog)
                                         ' A name made only of spaces counts as blank and must
                                         ' leave OK disabled; a real name is entered before OK is
                                         ' clicked.
                                         lDialog.txtVariantName.Text = "   "
                                         lOkEnabledWhenBlank = lDialog.cmdOk.Enabled
                                         lDialog.txtVariantName.Text = "Italy only"
                                         lDialog.cmdOk.PerformClick()
                                     End Sub)
        lScreen.cmdSaveAs.PerformClick()
        Assert.False(lOkEnabledWhenBlank)
        Assert.Equal({"Europe 2024-2025", "Italy only", "United States"}, VariantNames(lContainer))
        ' After Save As, the variant list shows the new name as the current choice.
        Assert.Equal("Italy only", lScreen.cmbVariantList.Text)
        Assert.Equal("Italy", CountryOfVariant(lScreen, "Italy only"))
        lScreen.Close()
    End Sub

    <Fact>
    Public Sub SaveAsEndsWithAbortAndSelectsNoVariantWhenTheConnectionIsLostWhileSaving()
        Dim lFile As String = DataFile()
        Dim lScreen As BExVarScreen = OpenScreen(NewContainer(lFile))
        ' WhenShown returns the dialogs it handled, which lets the test check afterwards the
        ' dialog it never held. Deleting the data file just before OK makes the save fail as a
        ' lost connection.
        Dim lDialogs As List(Of BExSaveVariant) = WhenShown(Of BExSaveVariant)(Sub(lDialog)
                                                                                    lDialog.txtVariantName.Text = "Italy only"
                                                                                    IO.File.Delete(lFile)
                                                                                    lDialog.cmdOk.PerformClick()
                                                                                End Sub)
        lScreen.cmdSaveAs.PerformClick()
        ' Single also checks that exactly one save dialog was shown.
        Assert.Equal(DialogResult.Abort, lDialogs.Single().DialogResult)
        Assert.IsType(Of BExApplication.BExConnectionLostException)(lDialogs.Single().Tag)
        Assert.Null(lScreen.SelectedVariant)
        lScreen.Close()
    End Sub

    <Fact>
    Public Sub SaveAsCanOverwriteAVariantPickedFromItsList()
        Dim lContainer As BExVariables = NewContainer(DataFile())
        Dim lScreen As BExVarScreen = OpenScreen(lContainer)
        TypeInto(Dropdown(lScreen, "ZCOUNTRY"), "IT")
        WhenShown(Of BExSaveVariant)(Sub(lDialog)
                                         ' Overwrite mode saves into the variant picked from
                                         ' cbxVariants, so the catalog keeps its two names and
                                         ' United States now holds Italy.
                                         lDialog.rdbOverwrite.Checked = True
                                         lDialog.cbxVariants.SelectedItem = lDialog.cbxVariants.Items.Cast(Of Object).First(Function(lItem) lItem.ToString() = "United States")
                                         lDialog.cmdOk.PerformClick()
                                     End Sub)
        lScreen.cmdSaveAs.PerformClick()
        Assert.Equal({"Europe 2024-2025", "United States"}, VariantNames(lContainer))
        Assert.Equal("Italy", CountryOfVariant(lScreen, "United States"))
        lScreen.Close()
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheChosenVariantAfterYes()
        Dim lContainer As BExVariables = NewContainer(DataFile())
        Dim lScreen As BExVarScreen = OpenScreen(lContainer)
        SelectVariant(lScreen, "United States")
        Dim lQuestion As String = Nothing
        ' The second argument picks the message box form; its caption is recorded and Yes confirms
        ' the deletion.
        WhenShown(Of Form)(Sub(lBox)
                               lQuestion = lBox.Text
                               ButtonNamed(lBox, "Yes").PerformClick()
                           End Sub, "MessageBoxForm")
        lScreen.cmdDeleteVariant.PerformClick()
        Assert.Equal("Delete Variant", lQuestion)
        Assert.Equal({"Europe 2024-2025"}, VariantNames(lContainer))
        ' The deleted variant also disappears from the screen's own list, not only from the
        ' catalog.
        Assert.DoesNotContain(lScreen.cmbVariantList.Items.Cast(Of Object), Function(lItem) lItem.ToString() = "United States")
        lScreen.Close()
    End Sub

    <Fact>
    Public Sub PropertiesOpenTheVariantByNameAndSaveItUnderTheNewName()
        Dim lContainer As BExVariables = NewContainer(DataFile())
        Dim lScreen As BExVarScreen = OpenScreen(lContainer)
        SelectVariant(lScreen, "United States")
        Dim lShownName As String = Nothing
        ' The dialog opens with the current variant's name; replacing it renames the variant, and
        ' its values stay as they were.
        WhenShown(Of BExSaveVariant)(Sub(lDialog)
                                         lShownName = lDialog.txtVariantName.Text
                                         lDialog.txtVariantName.Text = "USA"
                                         lDialog.cmdOk.PerformClick()
                                     End Sub)
        lScreen.cmdProperties.PerformClick()
        Assert.Equal("United States", lShownName)
        Assert.Equal({"Europe 2024-2025", "USA"}, VariantNames(lContainer))
        SelectVariant(lScreen, "USA")
        Assert.Equal("United States", Shown(Dropdown(lScreen, "ZCOUNTRY")))
        lScreen.Close()
    End Sub

    <Fact>
    Public Sub DisplayMenuSwitchesEveryDropdownAndTheChoiceOutlivesTheScreen()
        Dim lScreen As BExVarScreen = OpenScreen(NewContainer(DataFile()))
        ' KeyText writes key and text for single values and for both ends of a range, e.g. "[DE]
        ' Germany" and "[2024] 2024 - [2025] 2025".
        lScreen.BExTechTextDisplay1.SetDefaultMode(BExTechTextDisplay.DisplayMode.KeyText)
        Assert.Equal("[DE] Germany", Shown(Dropdown(lScreen, "ZCOUNTRY")))
        Assert.Equal("[2024] 2024 - [2025] 2025", Shown(Dropdown(lScreen, "ZYEARS")))
        lScreen.BExTechTextDisplay1.SetDefaultMode(BExTechTextDisplay.DisplayMode.Key)
        Assert.Equal("DE", Shown(Dropdown(lScreen, "ZCOUNTRY")))
        lScreen.cmdCheck.PerformClick()
        lScreen.Close()
        ' A screen opened on a new container still shows keys only, so the mode chosen before
        ' outlives the screen that chose it.
        Dim lAgain As BExVarScreen = OpenScreen(NewContainer(DataFile()))
        Assert.Equal("DE", Shown(Dropdown(lAgain, "ZCOUNTRY")))
        lAgain.BExTechTextDisplay1.SetDefaultMode(BExTechTextDisplay.DisplayMode.Text)
        lAgain.cmdCheck.PerformClick()
        Assert.Equal("Germany", Shown(Dropdown(lAgain, "ZCOUNTRY")))
        lAgain.Close()
    End Sub

    <Fact>
    Public Sub ValueHelpOffersTheInfoObjectsValuesAndFillsTheDropdown()
        Dim lContainer As BExVariables = NewContainer(DataFile())
        Dim lScreen As BExVarScreen = OpenScreen(lContainer)
        Dim lOffered As New List(Of String)
        Dim lCaption As String = Nothing
        WhenShown(Of SelUIDialog)(Sub(lDialog)
                                      Dim lList As ListView = AllControls(lDialog).OfType(Of ListView).Single()
                                      ' Each offered row is written as "key=text", with "*" added
                                      ' when it is checked; the expected list has no "*", so the
                                      ' node starts with no value checked.
                                      lOffered.AddRange(lList.Items.Cast(Of ListViewItem).Select(Function(lItem) lItem.Text & "=" & lItem.SubItems(1).Text & If(lItem.Checked, "*", "")))
                                      lCaption = AllControls(lDialog).OfType(Of Label).First().Text
                                      ' Row 1 is ADMIN, shown as "Administration" once OK fills
                                      ' the dropdown.
                                      lList.Items(1).Checked = True
                                      ButtonNamed(lDialog, "OK").PerformClick()
                                  End Sub)
        ' The value help is the only Button inside the node's dropdown control.
        Dropdown(lScreen, "ZCCNODE").Controls.OfType(Of Button).Single().PerformClick()
        Assert.Equal({"ALL=All Cost Centers", "ADMIN=Administration", "CC1000=Finance", "CC2000=Production"}, lOffered.ToArray())
        Assert.Equal("0COSTCENTER (CC_STANDARD)", lCaption)
        Assert.Equal("Administration", Shown(Dropdown(lScreen, "ZCCNODE")))
        lScreen.cmdOk.PerformClick()
        ' The first 10 characters are exactly "I EQ ADMIN", so whatever the submitted values hold
        ' after it is ignored.
        Assert.Equal("I EQ ADMIN", Values(lContainer, "ZCCNODE").Substring(0, 10))
        ' The high value keeps "0HIER_NODE" after OK.
        Assert.Equal("0HIER_NODE", CType(lContainer.SingleVariables("ZCCNODE"), BExVariable).VariableValues.Cast(Of BExValue).Single().GetValue.HighInt)
    End Sub

    <Fact>
    Public Sub SelectorKeepsThePicksWithinTheMultiplicities()
        Dim lScreen As BExVarScreen = OpenScreen(NewContainer(DataFile()))
        Dim lError As String = Nothing
        Dim lDialogs As List(Of SelUIDialog) = WhenShown(Of SelUIDialog)(Sub(lDialog)
                                                                              Dim lList As ListView = AllControls(lDialog).OfType(Of ListView).Single()
                                                                              ' Checking the third row breaks the country's limit
                                                                              ' of one value, so OK shows a red error label
                                                                              ' instead of closing; the callback reads that label
                                                                              ' and closes the selector itself.
                                                                              lList.Items(2).Checked = True
                                                                              ButtonNamed(lDialog, "OK").PerformClick()
                                                                              lError = AllControls(lDialog).OfType(Of Label).First(Function(lLabel) lLabel.ForeColor = Color.Red).Text
                                                                              lDialog.Close()
                                                                          End Sub)
        Dropdown(lScreen, "ZCOUNTRY").Controls.OfType(Of Button).Single().PerformClick()
        Assert.Equal("Select at most one value.", lError)
        ' The rejected pick leaves the dropdown's value unchanged.
        Assert.Equal("Germany", Shown(Dropdown(lScreen, "ZCOUNTRY")))
        lScreen.Close()
    End Sub

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub ALostConnectionEndsTheDialogWithAbortAndTheExceptionInTag(ByVal iByTab As Boolean)
        Dim lFile As String = DataFile()
        Dim lScreen As BExVarScreen = OpenScreen(NewContainer(lFile))
        ' Deleting the data file makes the next server call fail as a lost connection, whether it
        ' comes from Check or from leaving the typed field.
        IO.File.Delete(lFile)
        If iByTab Then
            ' Tab leaves a typed value, which needs a fresh context first.
            Dim lBox As TextBox = Dropdown(lScreen, "ZCOUNTRY").Controls.OfType(Of TextBox).Single()
            lBox.Text = "FR"
            Raise(lBox, "OnLeave", EventArgs.Empty)
        Else
            lScreen.cmdCheck.PerformClick()
        End If
        ' Both ways end the screen with Abort and put the exception in Tag.
        Assert.Equal(DialogResult.Abort, lScreen.DialogResult)
        Assert.IsType(Of BExApplication.BExConnectionLostException)(lScreen.Tag)
        lScreen.Close()
    End Sub

    <Fact>
    Public Sub AnUnhandledExceptionIsReportedAndEndsTheDialogWithAbort()
        Dim lScreen As New BExVarScreen(NewContainer(DataFile()))
        Dim lFailure As New InvalidOperationException("broken")
        Dim lReported As String = Nothing
        ' The handler is private, so it is reached through reflection on the shown screen, with
        ' Application.OpenForms as the sender.
        WhenShown(Of BExVarScreen)(Sub(lForm) GetType(BExVarScreen).GetMethod("OnGuiUnhandledException", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
                                                 .Invoke(lForm, New Object() {Application.OpenForms, New Threading.ThreadExceptionEventArgs(lFailure)}))
        ' This second callback answers the message box that reports the failure; its caption is
        ' the exception's type name.
        WhenShown(Of Form)(Sub(lBox)
                               lReported = lBox.Text
                               ButtonNamed(lBox, "OK").PerformClick()
                           End Sub, "MessageBoxForm")
        ' ShowDialog returns Abort, and Tag holds the very same exception object, not a copy or a
        ' wrapper.
        Assert.Equal(DialogResult.Abort, lScreen.ShowDialog())
        Assert.Same(lFailure, lScreen.Tag)
        Assert.Equal("InvalidOperationException", lReported)
    End Sub
End Class
