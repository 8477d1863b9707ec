<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Opens the forms as the host example does and answers the modal dialogs they open.
''' </summary>
Module Helpers

    ''' <summary>
    ''' A fresh copy of the sample data file, or of the sample with iReplace(0) replaced by iReplace(1) and so on.
    ''' </summary>
    Function DataFile(ByVal ParamArray iReplace() As String) As String
        Dim lText As String = IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sample.xml"))
        For lIndex As Integer = 0 To iReplace.Length - 1 Step 2
            Assert.Contains(iReplace(lIndex), lText)
            lText = lText.Replace(iReplace(lIndex), iReplace(lIndex + 1))
        Next
        Dim lPath As String = IO.Path.GetTempFileName()
        IO.File.WriteAllText(lPath, lText)
        Return lPath
    End Function

    Function NewContainer(ByVal iDataFile As String) As BExVariables
        Return New BExVariables(New BExQueryServer(iDataFile))
    End Function

    ''' <summary>
    ''' Shows the screen modeless, so that Load builds it and the test can work it.
    ''' </summary>
    Function OpenScreen(ByVal iContainer As BExVariables) As BExVarScreen
        Dim lScreen As New BExVarScreen(iContainer)
        lScreen.Show()
        Application.DoEvents()
        Return lScreen
    End Function

    Function Dropdown(ByVal iScreen As BExVarScreen, ByVal iVariable As String) As SelUICtrlDDBox
        Return iScreen.pnlAreaMiddle.Controls.OfType(Of SelUICtrlDDBox).Single(Function(lBox) CType(lBox.Tag, BExVariable).Name = iVariable)
    End Function

    Function Labels(ByVal iScreen As BExVarScreen) As List(Of String)
        Return iScreen.pnlAreaMiddle.Controls.OfType(Of Label).Select(Function(lLabel) lLabel.Text).ToList()
    End Function

    ''' <summary>
    ''' The text a dropdown shows.
    ''' </summary>
    Function Shown(ByVal iDropDown As SelUICtrlDDBox) As String
        Return iDropDown.Controls.OfType(Of TextBox).Single().Text
    End Function

    ''' <summary>
    ''' Types iText into an editable dropdown and presses Enter.
    ''' </summary>
    Sub TypeInto(ByVal iDropDown As SelUICtrlDDBox, ByVal iText As String)
        Dim lBox As TextBox = iDropDown.Controls.OfType(Of TextBox).Single()
        lBox.Text = iText
        Raise(lBox, "OnKeyDown", New KeyEventArgs(Keys.Enter))
    End Sub

    ''' <summary>
    ''' Raises a control's event through its On... method, as the user's mouse or keyboard does.
    ''' </summary>
    Sub Raise(ByVal iControl As Control, ByVal iMethod As String, ByVal iArgs As EventArgs)
        GetType(Control).GetMethod(iMethod, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(iControl, New Object() {iArgs})
    End Sub

    Function Values(ByVal iContainer As BExVariables, ByVal iVariable As String) As String
        Dim lParts As New List(Of String)
        For Each lValue As BExValue In CType(iContainer.SingleVariables(iVariable), BExVariable).VariableValues
            lParts.Add(lValue.GetValue.Sign & " " & lValue.GetValue.Operator & " " & lValue.GetValue.LowInt & If(lValue.GetValue.Operator = "BT", " " & lValue.GetValue.HighInt, ""))
        Next
        Return String.Join(";", lParts)
    End Function

    ''' <summary>
    ''' Once a modal form of type T (or named iTypeName) shows, runs iAction on it; the form answered is kept in the
    ''' returned list.
    ''' </summary>
    Function WhenShown(Of T As Form)(ByVal iAction As Action(Of T), Optional ByVal iTypeName As String = Nothing) As List(Of T)
        Dim lAnswered As New List(Of T)
        Dim lTimer As New Timer With {.Interval = 50}
        AddHandler lTimer.Tick, Sub()
                                    For Each lForm As Form In Application.OpenForms.Cast(Of Form).ToList()
                                        If TypeOf lForm Is T AndAlso lForm.Visible AndAlso lForm.Modal AndAlso (iTypeName Is Nothing OrElse lForm.GetType().Name = iTypeName) Then
                                            lTimer.Stop()
                                            lAnswered.Add(CType(lForm, T))
                                            iAction(CType(lForm, T))
                                            Return
                                        End If
                                    Next
                                End Sub
        lTimer.Start()
        Return lAnswered
    End Function

    Function ButtonNamed(ByVal iForm As Form, ByVal iText As String) As Button
        Return AllControls(iForm).OfType(Of Button).First(Function(lButton) lButton.Text.Replace("&", "") = iText)
    End Function

    Function AllControls(ByVal iParent As Control) As IEnumerable(Of Control)
        Return iParent.Controls.Cast(Of Control).SelectMany(Function(lChild) {lChild}.Concat(AllControls(lChild)))
    End Function
End Module
