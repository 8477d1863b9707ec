' Dialog for personalizing query variables: the user moves variables between an available list and
' a personalized list, changes their selections, and on OK the choices are written back. Each
' row's Tag holds a VariableSelections that pairs the variable with its current selections, so the
' rows carry the working data. The data constructor calls Init, and Load then fills both lists
' from the container and the hashtable. Edits go through the selector dialog (InvokeSelector) or,
' for currency and unit variables, through the inline text box (SetEditedValue). cmdOk_Click turns
' each row's selections into variable values, personalizes or un-personalizes variables in the
' container, and hands the container to the variable screen.
#Region " BEx Front-End using statements "
Imports com.sap.bi.et.analyzer.api.BExApplication
Imports com.sap.bi.et.analyzer.api.variables
Imports com.sap.bi.et.analyzer.rendering
Imports com.sap.bi.et.common
Imports com.sap.bi.et.Communication
Imports com.sap.bi.et.Communication.BExURLServices
Imports com.sap.bi.et.Communication.RSR_XLS_RFC
Imports com.sap.bi.et.selector
Imports com.sap.bi.et.selector.api
Imports System.Collections
Imports System.Windows.Forms
#End Region
#Region "BExVarPersonalize"

''' <summary>
''' Modal-style form whose result is delivered through pVarScreen.VariableContainer and DialogResult
''' rather than a return value.
''' </summary>
Public NotInheritable Class BExVarPersonalize
    Inherits Form

#Region "Private variables"
    ''' <summary>
    ''' Variable container the dialog works on; cmdOk_Click replaces it with the containers returned
    ''' by PersonalizeVariable and DeletePersonalizeVariable.
    ''' </summary>
    Private pVariables As BExVariables
    Private pTechnicalNames As Boolean
    ''' <summary>
    ''' Current selections of the non-personalized variables, keyed by BExVariable, with
    ''' VariableSelections values; read by Load and GetSelectedValues.
    ''' </summary>
    Private pSelections As Hashtable
    ''' <summary>
    ''' Variable screen that receives the final container when OK is pressed.
    ''' </summary>
    Private pVarScreen As BExVarScreen
    ''' <summary>
    ''' Display mode chosen in BExTechTextDisplay1; SetDisplayStyles formats the description column
    ''' from it.
    ''' </summary>
    Private pDisplayMode As BExTechTextDisplay.DisplayMode
    ''' <summary>
    ''' Row of the personalized list under the last mouse-down, or Nothing if the click hit empty
    ''' space; the inline editor writes into this row.
    ''' </summary>
    Private pSelectedItem As ListViewItem
    ''' <summary>
    ''' Mouse-down coordinates in list coordinates; the double-click handler uses pX to find the
    ''' clicked column.
    ''' </summary>
    Private pX As Integer
    Private pY As Integer
    ''' <summary>
    ''' Column index of the cell being edited inline and its text at the moment editing started.
    ''' </summary>
    Private pSubItemSelected As Integer
    Private pSubItemText As String
#End Region

    ''' <summary>
    ''' Pairs a variable with its selections; stored in ListViewItem.Tag. Being a structure, it is
    ''' copied when read out of a Tag, so changes must be assigned back to the Tag to take effect.
    ''' </summary>
    Friend Structure VariableSelections
        Friend Variable As BExVariable
        Friend Selections As ISelFullSelectedValues
    End Structure

#Region "Custom Constructors"
    ''' <summary>
    ''' Parameterless constructor only builds the controls: pVariables stays Nothing, so Load adds
    ''' no rows and Init is not run.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' InitializeComponent must come first because Init writes texts into the controls it creates.
    ''' iVariableContainer must not be Nothing, as Init reads its Application.
    ''' </summary>
    Friend Sub New(ByVal iVariableContainer As BExVariables, ByVal iVarSelections As Hashtable, _
                   ByVal iVarScreen As BExVarScreen)
        InitializeComponent()
        pVariables = iVariableContainer
        pSelections = iVarSelections
        pTechnicalNames = True
        pVarScreen = iVarScreen
        Init()
    End Sub
#End Region
#Region "Event handlers"
    ''' <summary>
    ''' Sorts each variable by its Personalized flag. Non-personalized rows take their Tag and cell
    ''' text from pSelections; personalized rows build both from the variable's stored values via
    ''' SetNewTag and GetValues.
    ''' </summary>
    Private Sub BExVarPersonalize_Load(ByVal iSender As Object, ByVal iEventArgs As System.EventArgs) Handles MyBase.Load
        Dim lItem As ListViewItem
        Dim lVariable As BExVariable

        ' The widths of the form and its panels once it has scaled to its font are the reference
        ' for ResizeControls; until then it leaves the panels alone.
        pWidth = Me.Width
        pLeftWidth = pnlLeft.Width
        pRightWidth = pnlRight.Width

        If Not pVariables Is Nothing Then
            For Each lVariable In pVariables
                If lVariable.Personalized = BExVariable.VariablePersonalization.NotPersonalized Then
                    lItem = New ListViewItem(New String() {lVariable.Text, GetSelectedValues(lVariable)})
                    lItem.Tag = pSelections(lVariable)
                    ltvAvailableVariables.Items.AddRange(New ListViewItem() {lItem})
                Else
                    lItem = New ListViewItem(New String() {lVariable.Text, GetValues(lVariable)})
                    lItem.Tag = SetNewTag(lVariable)
                    ltvPersonalizedVariables.Items.AddRange(New ListViewItem() {lItem})
                End If
            Next
            ' Writes column 0 of every row in the current display mode, replacing the plain Text
            ' used when the rows were created.
            SetTechnicalNames()
        End If
    End Sub

    ''' <summary>
    ''' Opens the documentation page for this dialog in the default handler; any failure is only
    ''' traced.
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Dim lUrl As String
        Try
            lUrl = BExURLServices.GetDocuUrl(BExURLServices.BExTopic.PersonalizeVariables, "", Nothing)
            System.Diagnostics.Process.Start(lUrl)
        Catch ex As Exception
            Trace.WriteLine("Failed in invoking the help")
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Close()
    End Sub

    ''' <summary>
    ''' Only the first selected personalized row is handled. Currency and unit variables are skipped
    ''' here, since they are edited inline by double-click. The row is only updated when the
    ''' selector returns at least one value.
    ''' </summary>
    Private Sub cmdModifySelections_Click(ByVal iSender As Object, ByVal iEventArgs As System.EventArgs) Handles cmdModifySelections.Click
        Dim lVarSelections As VariableSelections
        Dim lSingleSelection As ISelFullSelectedValue
        Dim lSelections As ISelFullSelectedValues
        Dim lSelectionList As String = ""
        Dim lCurrentVariable As BExVariable

        If ltvPersonalizedVariables.SelectedItems.Count > 0 Then
            With CType(ltvPersonalizedVariables.SelectedItems(0).Tag, VariableSelections)
                lCurrentVariable = .Variable
            End With
            If Not (lCurrentVariable.VarType = BExVariable.VariableType.VARTYP_CURRENCY) And _
                 Not (lCurrentVariable.VarType = BExVariable.VariableType.VARTYP_UNIT) Then
                lSelections = InvokeSelector(lCurrentVariable)
                If Not lSelections Is Nothing Then
                    lVarSelections = New VariableSelections
                    lVarSelections.Variable = lCurrentVariable
                    lVarSelections.Selections = lSelections
                    ltvPersonalizedVariables.SelectedItems(0).Tag = lVarSelections

                    ' Builds the cell text, e.g. {BT "A".."C"}, {EQ with empty low text, low key
                    ' "K7"} gives ";A - C;K7", shown as "A - C;K7" after the leading separator is
                    ' cut off.
                    For Each lSingleSelection In lSelections
                        If lSingleSelection.ValueOperator = "BT" Then
                            lSelectionList = lSelectionList & ";" & lSingleSelection.ValueLowText & " - " & lSingleSelection.ValueHighText
                        ElseIf lSingleSelection.ValueLowText Is Nothing OrElse lSingleSelection.ValueLowText = "" Then
                            lSelectionList = lSelectionList & ";" & lSingleSelection.ValueLowInt
                        Else
                            lSelectionList = lSelectionList & ";" & lSingleSelection.ValueLowText
                        End If
                    Next
                    If lSelectionList.Length > 1 Then
                        ltvPersonalizedVariables.SelectedItems(0).SubItems(1).Text = lSelectionList.Substring(1)
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub cmdMoveLeft_Click(ByVal iSender As Object, ByVal iEventArgs As System.EventArgs) Handles cmdMoveLeft.Click
        MoveLeft()
    End Sub

    Private Sub cmdMoveRight_Click(ByVal iSender As Object, ByVal iEventArgs As System.EventArgs) Handles cmdMoveRight.Click
        MoveRight()
    End Sub

    ''' <summary>
    ''' Commits the dialog. Personalized rows with non-blank selection text become values of their
    ''' variables and are personalized together. Available rows whose variable is still flagged as
    ''' personalized were moved back and are un-personalized one by one. The container that results
    ''' goes to the variable screen.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal iSender As Object, ByVal iEventArgs As System.EventArgs) Handles cmdOk.Click
        Dim lItem As ListViewItem
        Dim lPersonalizedNames As New ArrayList
        ' Stored before any variable is processed, so it takes effect even if no variable changes.
        pVariables.Application.ShowPersVariable = chkShowInVarScreen.Checked
        Dim lSelections As ISelFullSelectedValues
        Dim lSingleSelection As ISelFullSelectedValue
        Dim lCurrentVariable As BExVariable
        Dim lValue As BExValues.VariableValue

        For Each lItem In ltvPersonalizedVariables.Items
            ' A row whose selection cell is blank keeps its variable's values untouched and is not
            ' personalized.
            If Trim(lItem.SubItems(1).Text) <> "" Then
                With CType(lItem.Tag, VariableSelections)
                    lCurrentVariable = .Variable
                    lSelections = .Selections
                End With
                If Not lSelections Is Nothing AndAlso lSelections.Count > 0 Then
                    ' Existing values are cleared so the variable ends up holding exactly the
                    ' row's selections.
                    lCurrentVariable.VariableValues.RemoveAll()
                    For Each lSingleSelection In lSelections
                        lValue = New BExValues.VariableValue
                        lValue.HighInt = lSingleSelection.ValueHighIntNC
                        lValue.LowInt = lSingleSelection.ValueLowIntNC
                        lValue.VarLowText = lSingleSelection.ValueLowText
                        lValue.Operator = lSingleSelection.ValueOperator
                        ' Interval and Multiple keep the internal keys and add the external ones;
                        ' every other parameter selection stores the external values in the
                        ' internal fields too.
                        If lCurrentVariable.ParameterSelection = BExVariable.VariableParameterSelection.Interval Or _
                        lCurrentVariable.ParameterSelection = BExVariable.VariableParameterSelection.Multiple Then
                            lValue.VarHighExt = lSingleSelection.ValueHighExtNC
                            lValue.VarLowExt = lSingleSelection.ValueLowExtNC
                        Else
                            lValue.HighInt = lSingleSelection.ValueHighExtNC
                            lValue.LowInt = lSingleSelection.ValueLowExtNC
                            lValue.VarHighExt = lSingleSelection.ValueHighExtNC
                            lValue.VarLowExt = lSingleSelection.ValueLowExtNC
                        End If
                        lValue.Sign = lSingleSelection.ValueSign
                        lValue.VarID = lCurrentVariable.Name
                        lValue.VarHandle = lCurrentVariable.Handle
                        ' This runs after the parameter-selection branch so that, for hierarchy
                        ' nodes, HighInt always ends up holding the node's InfoObject name.
                        ' InvokeSelector and SetNewTag read it back from HighInt into NodeIObjName.
                        If lCurrentVariable.VarType = BExVariable.VariableType.VARTYP_HIERARCHY_NODE Then
                            lValue.HighInt = lSingleSelection.NodeIObjName
                        End If
                        ' Currency and unit rows come from SetEditedValue, which fills only the
                        ' low text, so that text becomes the internal low value.
                        If lCurrentVariable.VarType = BExVariable.VariableType.VARTYP_CURRENCY Or _
                        lCurrentVariable.VarType = BExVariable.VariableType.VARTYP_UNIT Then
                            lValue.LowInt = lSingleSelection.ValueLowText
                        End If
                        lCurrentVariable.VariableValues.SetValue(lValue)
                        ' The name is added once per selection, so a variable with several values
                        ' appears several times in the list passed to PersonalizeVariable.
                        lPersonalizedNames.Add(lCurrentVariable.Name)
                    Next
                End If
            End If
        Next
        If lPersonalizedNames.Count > 0 Then
            ' PersonalizeVariable returns the container that replaces pVariables; the second loop
            ' below works on that returned container.
            pVariables = pVariables.PersonalizeVariable(lPersonalizedNames)
        End If

        ' An available row whose variable is still flagged as personalized was moved out of the
        ' personalized list in this dialog session.
        For Each lItem In ltvAvailableVariables.Items
            If Trim(lItem.SubItems(1).Text) <> "" Then
                With CType(lItem.Tag, VariableSelections)
                    lCurrentVariable = .Variable
                    lSelections = .Selections
                End With
                ' Rows of variables that were never personalized are left alone; their selections
                ' are not written here.
                If lCurrentVariable.Personalized <> BExVariable.VariablePersonalization.NotPersonalized Then
                    If Not lSelections Is Nothing AndAlso lSelections.Count > 0 Then
                        lCurrentVariable.VariableValues.RemoveAll()
                        For Each lSingleSelection In lSelections
                            lValue = New BExValues.VariableValue
                            lValue.HighInt = lSingleSelection.ValueHighIntNC
                            lValue.LowInt = lSingleSelection.ValueLowIntNC
                            lValue.VarLowText = lSingleSelection.ValueLowText
                            lValue.Operator = lSingleSelection.ValueOperator
                            If lCurrentVariable.ParameterSelection = BExVariable.VariableParameterSelection.Interval Or _
                            lCurrentVariable.ParameterSelection = BExVariable.VariableParameterSelection.Multiple Then
                                lValue.VarHighExt = lSingleSelection.ValueHighExtNC
                                lValue.VarLowExt = lSingleSelection.ValueLowExtNC
                            Else
                                lValue.HighInt = lSingleSelection.ValueHighExtNC
                                lValue.LowInt = lSingleSelection.ValueLowExtNC
                                lValue.VarHighExt = lSingleSelection.ValueHighExtNC
                                lValue.VarLowExt = lSingleSelection.ValueLowExtNC
                            End If
                            lValue.Sign = lSingleSelection.ValueSign
                            lValue.VarID = lCurrentVariable.Name
                            lValue.VarHandle = lCurrentVariable.Handle
                            If lCurrentVariable.VarType = BExVariable.VariableType.VARTYP_HIERARCHY_NODE Then
                                lValue.HighInt = lSingleSelection.NodeIObjName
                            End If
                            If lCurrentVariable.VarType = BExVariable.VariableType.VARTYP_CURRENCY Or _
                            lCurrentVariable.VarType = BExVariable.VariableType.VARTYP_UNIT Then
                                lValue.LowInt = lSingleSelection.ValueLowText
                            End If
                            lCurrentVariable.VariableValues.SetValue(lValue)
                        Next
                    End If
                    If Not lCurrentVariable Is Nothing Then
                        ' Each call returns a new container, and the next un-personalization is
                        ' applied to it.
                        pVariables = pVariables.DeletePersonalizeVariable(lCurrentVariable.Name)
                    End If
                End If
            End If
        Next
        ' The variable screen receives the container only on OK; Cancel closes without touching
        ' it.
        pVarScreen.VariableContainer = pVariables
        Me.DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub cmdTechnicalNames_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SetTechnicalNames()
    End Sub
#End Region
#Region "User Implementation of Class methods"
    ''' <summary>
    ''' Joins the selections stored for iVariable in pSelections into display text, with ranges as
    ''' "low - high" and single values by low text or, if that is empty, by low key. If pSelections
    ''' holds no entry, CType yields an empty structure, the If is skipped, and the function returns
    ''' Nothing.
    ''' </summary>
    Private Function GetSelectedValues(ByVal iVariable As BExVariable) As String
        Dim lSingleSelection As ISelFullSelectedValue
        Dim lSelections As ISelFullSelectedValues
        Dim lSelectionList As String = ""

        With CType(pSelections(iVariable), VariableSelections)
            lSelections = .Selections
        End With

        If Not lSelections Is Nothing AndAlso lSelections.Count > 0 Then

            For Each lSingleSelection In lSelections
                If (lSingleSelection.ValueOperator = "BT") Then
                    lSelectionList = lSelectionList & ";" & lSingleSelection.ValueLowText & " - " & lSingleSelection.ValueHighText
                Else
                    If lSingleSelection.ValueLowText = "" Then
                        lSelectionList = lSelectionList & ";" & lSingleSelection.ValueLowInt
                    Else
                        lSelectionList = lSelectionList & ";" & lSingleSelection.ValueLowText
                    End If
                End If
            Next
            ' A single entry with empty text leaves only ";" (length 1), which gives "".
            If lSelectionList.Length > 1 Then
                Return lSelectionList.Substring(1)
            Else
                Return ""
            End If
        End If
    End Function
    'changes for UTF8 begin
    Private Function GetValues(ByVal iVariable As BExVariable) As String
        Dim lVariableValue As BExValue
        Dim lValueList As String = ""

        For Each lVariableValue In iVariable.VariableValues
            If lVariableValue.GetValue.Operator = "BT" Then
                lValueList = lValueList & ";" & lVariableValue.GetValue.VarLowText & " - " & lVariableValue.GetValue.VarHighText
            Else
                If lVariableValue.GetValue.VarLowText Is Nothing OrElse lVariableValue.GetValue.VarLowText = "" Then
                    lValueList = lValueList & "," & lVariableValue.GetValue.LowInt
                Else
                    lValueList = lValueList & "," & lVariableValue.GetValue.VarLowText
                End If
            End If
        Next
        'changes for UTF8 end
        If lValueList.Length > 1 Then
            Return lValueList.Substring(1)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Sets all captions from BExVariableTexts, starts with Modify disabled until a suitable row is
    ''' selected, and loads the checkbox from the application setting that cmdOk_Click writes back.
    ''' </summary>
    Private Sub Init()
        lblAvailableVariables.Text = BExVariableTexts.AvailableVariables
        lblPersonalizedVariables.Text = BExVariableTexts.PersonalizedVariables
        cmdOk.Text = BExVariableTexts.Ok
        cmdCancel.Text = BExVariableTexts.Cancel
        cmdHelp.Text = BExVariableTexts.Help

        lblPersonalize.Text = BExVariableTexts.YouCanPersonalizeSingleVariablesWithASpecificSelection & ". " & _
                                BExVariableTexts.PersonalizedVariablesDoNotAppearOnAnyVariableScreensAnymore & ". "
        cmdModifySelections.Text = BExVariableTexts.ModifySelections
        Me.Text = BExVariableTexts.PersonalizeVariables
        'changes for UTF8 begin
        clhAvailSelections.Text = BExVariableTexts.Selections
        clhAvailVarDesc.Text = BExVariableTexts.Description
        clhPersSelections.Text = BExVariableTexts.Selections
        clhPersVarDesc.Text = BExVariableTexts.Description
        'changes for UTF8 end
        cmdModifySelections.Enabled = False

        chkShowInVarScreen.Text = BExVariableTexts.ShowPersonalizedVariablesInVariableScreen
        chkShowInVarScreen.Checked = pVariables.Application.ShowPersVariable


        SetToolTip()

        ' Arrow pictures are taken by index from the shared small image list.
        pcbMoveRight.Image = BExSharedImageList.SmallImageList.Images(20)
        pcbMoveLeft.Image = BExSharedImageList.SmallImageList.Images(19)

    End Sub

    ''' <summary>
    ''' Opens the selector dialog for iVariable, preloaded with its current values. Returns the
    ''' confirmed selections if there is at least one, and Nothing otherwise, including when the
    ''' dialog is not confirmed. A lost connection is not rethrown: the form is marked Abort and the
    ''' exception is kept in Tag.
    ''' </summary>
    Private Function InvokeSelector(ByVal iVariable As BExVariable) As ISelFullSelectedValues
        Dim lDocuObjectID As String
        Dim lSelectorContext As SelContext

        Dim lSelections As ISelFullSelectedValues = New SelSelectedValues("dummy")
        Dim lBExSelector As BExSelectorDialog.SelUIDialog

        If lDocuObjectID Is Nothing Then
            lDocuObjectID = ""
        End If

        Try
            ' The default context is built for the variable's InfoObject, with the docu ID reduced
            ' to an empty string by the check above.
            lSelectorContext = SELContextFactory.GetDefaultContext(SELTCaller.REPBEx, iVariable.ObjectName, lDocuObjectID)

            ' Multiplicities follow the parameter selection. Single allows exactly one value.
            ' Interval allows exactly one range. Multiple allows any number of values and ranges,
            ' plus exclusions. Any other characteristic selection type allows many values and at
            ' most one range.
            If iVariable.VarType = BExVariable.VariableType.VARTYP_CHARACTERISTIC Then
                If iVariable.ParameterSelection = BExVariable.VariableParameterSelection.Single Then
                    lSelectorContext.SelectorType = SELTSelectorType.SINGLE_SELECTOR
                    lSelectorContext.SelectionObject.ValueMultiplicity = SELTMultiplicity.ONE
                    lSelectorContext.SelectionObject.HierMultiplicity = SELTMultiplicity.ZERO_ONE
                    lSelectorContext.SelectionObject.RangeMultiplicity = SELTMultiplicity.ZERO_ONE
                ElseIf iVariable.ParameterSelection = BExVariable.VariableParameterSelection.Interval Then
                    lSelectorContext.SelectorType = SELTSelectorType.MULTI_SELECTOR
                    lSelectorContext.SelectionObject.ValueMultiplicity = SELTMultiplicity.ZERO_ONE
                    lSelectorContext.SelectionObject.HierMultiplicity = SELTMultiplicity.ZERO_ONE
                    lSelectorContext.SelectionObject.RangeMultiplicity = SELTMultiplicity.ONE
                ElseIf iVariable.ParameterSelection = BExVariable.VariableParameterSelection.Multiple Then
                    lSelectorContext.SelectorType = SELTSelectorType.MULTI_SELECTOR
                    lSelectorContext.SelectionObject.ValueMultiplicity = SELTMultiplicity.ZERO_MORE
                    lSelectorContext.SelectionObject.HierMultiplicity = SELTMultiplicity.ZERO_ONE
                    lSelectorContext.SelectionObject.RangeMultiplicity = SELTMultiplicity.ZERO_MORE
                    CType(lSelectorContext.SelectionObject, ISelAttribute).AllowExcludeOption = True
                Else
                    lSelectorContext.SelectorType = SELTSelectorType.MULTI_SELECTOR
                    lSelectorContext.SelectionObject.ValueMultiplicity = SELTMultiplicity.ZERO_MORE
                    lSelectorContext.SelectionObject.HierMultiplicity = SELTMultiplicity.ZERO_ONE
                    lSelectorContext.SelectionObject.RangeMultiplicity = SELTMultiplicity.ZERO_ONE
                End If
            ElseIf iVariable.VarType = BExVariable.VariableType.VARTYP_HIERARCHY_NODE Then
                ' MultipleSingle allows many nodes; Single requires exactly one; other types keep
                ' the default selector type and node multiplicity.
                If iVariable.ParameterSelection = BExVariable.VariableParameterSelection.MultipleSingle Then
                    lSelectorContext.SelectionObject.HierMultiplicity = SELTMultiplicity.ZERO_MORE
                    lSelectorContext.SelectorType = SELTSelectorType.MULTI_SELECTOR
                ElseIf iVariable.ParameterSelection = BExVariable.VariableParameterSelection.Single Then
                    lSelectorContext.SelectionObject.HierMultiplicity = SELTMultiplicity.ONE
                End If
                lSelectorContext.SelectionObject.ValueMultiplicity = SELTMultiplicity.ZERO_ONE
                lSelectorContext.SelectionObject.RangeMultiplicity = SELTMultiplicity.ZERO_ONE
            ElseIf iVariable.VarType = BExVariable.VariableType.VARTYP_FORMULA Then
                lSelectorContext.SelectorType = SELTSelectorType.SINGLE_SELECTOR
                lSelectorContext.ValueSource = New SelHierMetaData
                lSelectorContext.SelectionObject.ValueMultiplicity = SELTMultiplicity.ONE
                lSelectorContext.SelectionObject.HierMultiplicity = SELTMultiplicity.ZERO_ONE
                lSelectorContext.SelectionObject.RangeMultiplicity = SELTMultiplicity.ZERO_ONE
                lSelectorContext.SelectionObject.AllowFavourites = False
                lSelectorContext.SelectionObject.AllowHistory = False
                lSelectorContext.SelectionObject.AllowRestrictions = False
                lSelectorContext.SelectionObject.AllowSettings = False
            End If
            lSelectorContext.SelectionObject.SessionHandle = iVariable.Handle
            lSelectorContext.SelectionObject.ReadMode = SELTReadMode.ALWAYS      'issue: regression after SP12
            lBExSelector = New BExSelectorDialog.SelUIDialog
            lBExSelector.SelectorContext = lSelectorContext
            ' Metadata is marked as not loaded, so the selector reads it again for this context.
            lBExSelector.SelectorContext.SelectionObject.MetaDataLoaded = False
            lBExSelector.Selections = New SelSelectedValues("dummy")

            ' Converts each stored value into a selector value. LowFlag is always set, and
            ' HighFlag only for BT ranges, so single values carry just a low bound.
            For Each lValue As BExValue In iVariable.VariableValues
                Dim lSelectedValue As ISelFullSelectedValue = lSelectorContext.Selections.CreateSelectedValue

                lSelectedValue.LowFlag = SELTLowHighFlag.FlagSet

                lSelectedValue.ValueHighInt = lValue.GetValue.HighInt
                lSelectedValue.ValueLowInt = lValue.GetValue.LowInt

                lSelectedValue.ValueHighIntNC = lValue.GetValue.HighInt
                lSelectedValue.ValueLowIntNC = lValue.GetValue.LowInt

                lSelectedValue.ValueLowText = lValue.GetValue.VarLowText
                lSelectedValue.ValueHighText = lValue.GetValue.VarHighText
                lSelectedValue.ValueHighExt = lValue.GetValue.VarHighExt
                lSelectedValue.ValueLowExt = lValue.GetValue.VarLowExt

                If iVariable.ParameterSelection = BExVariable.VariableParameterSelection.Interval Or _
                iVariable.ParameterSelection = BExVariable.VariableParameterSelection.Multiple Then
                    lSelectedValue.ValueHighExtNC = lValue.GetValue.VarHighExt
                    lSelectedValue.ValueLowExtNC = lValue.GetValue.VarLowExt
                Else
                    lSelectedValue.ValueHighExtNC = lValue.GetValue.VarHighExt
                    lSelectedValue.ValueLowExtNC = lValue.GetValue.VarLowExt
                End If

                ' For hierarchy nodes, cmdOk_Click stores the node's InfoObject name in HighInt,
                ' so it is read back from there.
                If iVariable.VarType = BExVariable.VariableType.VARTYP_HIERARCHY_NODE Then
                    lSelectedValue.NodeIObjName = lValue.GetValue.HighInt
                End If
                lSelectedValue.InfoObjectName = iVariable.ObjectName
                lSelectedValue.ValueSign = lValue.GetValue.Sign
                lSelectedValue.ValueOperator = lValue.GetValue.Operator
                If lSelectedValue.ValueOperator.Equals("BT") Then
                    lSelectedValue.HighFlag = SELTLowHighFlag.FlagSet
                End If
                lSelections.Add(lSelectedValue)
            Next
            lBExSelector.Selections = lSelections

            ' A confirmed dialog with no selections returns Nothing, which leaves the row
            ' unchanged in cmdModifySelections_Click.
            If lBExSelector.ShowSelector = True Then
                If Not lBExSelector.Selections Is Nothing AndAlso lBExSelector.Selections.Count > 0 Then
                    Return lBExSelector.Selections
                Else
                    Return Nothing
                End If
            End If

        Catch ex As BExConnectionLostException
            Me.DialogResult = DialogResult.Abort
            Me.Tag = ex
        End Try

    End Function

    ''' <summary>
    ''' Starts inline editing, but only for currency and unit rows, which cannot use the selector.
    ''' The clicked column is found by summing column widths from the left. For example, with widths
    ''' 150 and 200 and a click at x=180, column 0 spans 0..150 and fails, column 1 spans 150..350
    ''' and matches. Column 0 (the description) is never edited.
    ''' </summary>
    Private Sub ltvPersonalizedVariables_DoubleClick(ByVal iSender As Object, ByVal iEventArgs As System.EventArgs) Handles ltvPersonalizedVariables.DoubleClick
        Dim lColumn As Integer
        Dim lClickX As Integer = pX
        Dim lColumnLeft As Integer = 0
        Dim lColumnRight As Integer = ltvPersonalizedVariables.Columns(0).Width

        If pSelectedItem Is Nothing Then
            Exit Sub
        End If
        Dim lCurrentVariable As BExVariable
        With CType(pSelectedItem.Tag, VariableSelections)
            lCurrentVariable = .Variable
        End With
        If Not (lCurrentVariable.VarType = BExVariable.VariableType.VARTYP_CURRENCY) And _
             Not (lCurrentVariable.VarType = BExVariable.VariableType.VARTYP_UNIT) Then
            Exit Sub
        End If
        For lColumn = 0 To ltvPersonalizedVariables.Columns.Count - 1
            ' The bounds are exclusive, so a click exactly on a column border matches no column.
            If lClickX > lColumnLeft AndAlso lClickX < lColumnRight Then
                pSubItemSelected = lColumn

                pSubItemText = pSelectedItem.SubItems(pSubItemSelected).Text
                Exit For
            End If
            lColumnLeft = lColumnRight
            ' The next column's right edge; after the last column the loop ends anyway.
            lColumnRight = lColumnRight + ltvPersonalizedVariables.Columns((lColumn + 1) Mod ltvPersonalizedVariables.Columns.Count).Width
        Next
        If pSubItemSelected = 0 Then
            Exit Sub
        End If

        ' The text box takes the size of the cell, e.g. 200 wide, and sits at the column's left
        ' edge (150) shifted by the panel and list offsets.
        txtValue.Size = New Size(ltvPersonalizedVariables.Columns(pSubItemSelected).Width, pSelectedItem.Bounds.Bottom - pSelectedItem.Bounds.Top)
        ' The list lies in pnlRight, the editor on the form itself.
        txtValue.Location = New Point(pnlRight.Left + ltvPersonalizedVariables.Location.X + lColumnLeft, pnlRight.Top + ltvPersonalizedVariables.Location.Y + pSelectedItem.Bounds.Y)
        txtValue.Show()
        txtValue.Text = pSubItemText
        txtValue.SelectAll()
        txtValue.Focus()


    End Sub

    ''' <summary>
    ''' Records the row and point under the cursor for the double-click that may follow; the
    ''' DoubleClick event has no coordinates of its own.
    ''' </summary>
    Private Sub ltvPersonalizedVariables_MouseDown(ByVal iSender As Object, ByVal iEventArgs As System.Windows.Forms.MouseEventArgs) Handles ltvPersonalizedVariables.MouseDown
        pSelectedItem = ltvPersonalizedVariables.GetItemAt(iEventArgs.X, iEventArgs.Y)
        pX = iEventArgs.X
        pY = iEventArgs.Y

    End Sub

    ''' <summary>
    ''' Modify is enabled only for variables that the selector can handle; currency and unit rows
    ''' are edited by double-click instead.
    ''' </summary>
    Private Sub ltvPersonalizedVariables_SelectedIndexChanged(ByVal iSender As Object, ByVal iEventArgs As System.EventArgs) Handles ltvPersonalizedVariables.SelectedIndexChanged
        If ltvPersonalizedVariables.SelectedItems.Count > 0 Then
            Dim lCurrentVariable As BExVariable
            With CType(ltvPersonalizedVariables.SelectedItems(0).Tag, VariableSelections)
                lCurrentVariable = .Variable
            End With
            If Not (lCurrentVariable.VarType = BExVariable.VariableType.VARTYP_CURRENCY) And _
                 Not (lCurrentVariable.VarType = BExVariable.VariableType.VARTYP_UNIT) Then
                cmdModifySelections.Enabled = True
            Else
                cmdModifySelections.Enabled = False

            End If
        Else
            cmdModifySelections.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Moves the first selected personalized row to the available list. A new item is built with
    ''' both cell texts and the same Tag, so pending selections move with it. The variable's
    ''' Personalized flag is left as it is, which is how cmdOk_Click recognises rows moved back.
    ''' </summary>
    Private Sub MoveLeft()
        If ltvPersonalizedVariables.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        Dim lItem As ListViewItem = New ListViewItem(New String() {ltvPersonalizedVariables.SelectedItems(0).SubItems(0).Text, ltvPersonalizedVariables.SelectedItems(0).SubItems(1).Text})
        lItem.Tag = ltvPersonalizedVariables.SelectedItems(0).Tag
        ltvAvailableVariables.Items.AddRange(New ListViewItem() {lItem})
        ltvPersonalizedVariables.SelectedItems(0).Remove()

    End Sub
    ''' <summary>
    ''' Mirror of MoveLeft: the first selected available row moves to the personalized list with its
    ''' Tag. On OK it is personalized if its selection cell is not blank.
    ''' </summary>
    Private Sub MoveRight()
        If ltvAvailableVariables.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        Dim lItem As ListViewItem = New ListViewItem(New String() {ltvAvailableVariables.SelectedItems(0).SubItems(0).Text, ltvAvailableVariables.SelectedItems(0).SubItems(1).Text})

        lItem.Tag = ltvAvailableVariables.SelectedItems(0).Tag
        ltvPersonalizedVariables.Items.AddRange(New ListViewItem() {lItem})
        ltvAvailableVariables.SelectedItems(0).Remove()


    End Sub
    ''' <summary>
    ''' The arrow pictures act as buttons on a left-button release.
    ''' </summary>
    Private Sub pcbMoveLeft_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pcbMoveLeft.MouseUp
        If e.Button = MouseButtons.Left Then
            MoveLeft()
        End If

    End Sub
    Private Sub pcbMoveRight_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pcbMoveRight.MouseUp
        If e.Button = MouseButtons.Left Then
            MoveRight()
        End If
    End Sub

    Private Sub pcbTechnicalNames_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SetTechnicalNames()
    End Sub

    ''' <summary>
    ''' Handles the display-mode change of BExTechTextDisplay1 and rewrites the description column
    ''' of both lists.
    ''' </summary>
    Private Sub SetDisplayMode(ByVal iMode As BExTechTextDisplay.DisplayMode) Handles BExTechTextDisplay1.DisplayModeChanged
        pDisplayMode = iMode
        SetTechnicalNames()
    End Sub

    ''' <summary>
    ''' Formats the variable's description for the current mode; for text "Region" and key
    ''' "ZREGION": Key "ZREGION", KeyText "[ZREGION] Region", Text "Region", TextKey "Region
    ''' [ZREGION]". Any other mode returns Nothing.
    ''' </summary>
    Private Function SetDisplayStyles(ByVal iText As String, ByVal iKey As String) As String
        Select Case pDisplayMode
            Case BExTechTextDisplay.DisplayMode.Key
                Return iKey
            Case BExTechTextDisplay.DisplayMode.KeyText
                Return "[" & iKey & "] " & iText
            Case BExTechTextDisplay.DisplayMode.Text
                Return iText
            Case BExTechTextDisplay.DisplayMode.TextKey
                Return iText & " [" & iKey & "]"
        End Select
    End Function

    ''' <summary>
    ''' Builds the Tag for an already personalized variable from its stored values, filling both the
    ''' plain and the NC fields so that cmdOk_Click can rebuild the same values if the row is not
    ''' edited.
    ''' </summary>
    Private Function SetNewTag(ByVal iVariable As BExVariable) As VariableSelections

        Dim lSelections As ISelFullSelectedValues = New SelSelectedValues("dummy")
        Dim lSelection As ISelFullSelectedValue
        Dim lValue As BExValue


        For Each lValue In iVariable.VariableValues
            lSelection = New SelSelectedValue

            lSelection.ValueLowInt = lValue.GetValue.LowInt
            lSelection.ValueHighInt = lValue.GetValue.HighInt

            lSelection.ValueLowText = lValue.GetValue.VarLowText
            lSelection.ValueHighText = lValue.GetValue.VarHighText

            lSelection.ValueHighExtNC = lValue.GetValue.VarHighExt
            lSelection.ValueHighIntNC = lValue.GetValue.HighInt
            lSelection.ValueLowExtNC = lValue.GetValue.VarLowExt
            lSelection.ValueLowIntNC = lValue.GetValue.LowInt
            lSelection.ValueOperator = lValue.GetValue.Operator
            lSelection.ValueSign = lValue.GetValue.Sign
            ' Inverse of the mapping in cmdOk_Click: for hierarchy nodes, HighInt holds the node's
            ' InfoObject name.
            If iVariable.VarType = BExVariable.VariableType.VARTYP_HIERARCHY_NODE Then
                lSelection.NodeIObjName = lValue.GetValue.HighInt
            End If
            lSelections.Add(lSelection)
        Next
        Dim lVarSelections As New VariableSelections
        lVarSelections.Variable = iVariable
        lVarSelections.Selections = lSelections
        Return lVarSelections
    End Function

    Private Sub SetToolTip()
        ttpPersonalizeVariables.SetToolTip(cmdMoveLeft, BExVariableTexts.MovePersonalizedVariableToAvailableVariableCollection)
        ttpPersonalizeVariables.SetToolTip(cmdMoveRight, BExVariableTexts.MoveSelectedVariableToPersonalizedVariableCollection)
        ttpPersonalizeVariables.SetToolTip(Me, BExVariableTexts.DisplayTechnicalNamesAndDescriptions)

    End Sub

    ''' <summary>
    ''' Rewrites column 0 of both lists through SetDisplayStyles from each row's variable. Both
    ''' lists' Tags must hold a VariableSelections.
    ''' </summary>
    Private Sub SetTechnicalNames()
        pTechnicalNames = Not pTechnicalNames

        Dim lListViewItem As ListViewItem

        Dim lVariable As BExVariable
        For Each lListViewItem In ltvAvailableVariables.Items
            With CType(lListViewItem.Tag, VariableSelections)
                lVariable = .Variable
            End With
            lListViewItem.SubItems(0).Text = SetDisplayStyles(lVariable.Text, lVariable.Name)
        Next
        For Each lListViewItem In ltvPersonalizedVariables.Items

            With CType(lListViewItem.Tag, VariableSelections)
                lVariable = .Variable
            End With
            ' Rows of the personalized list without a variable keep their text.
            If Not lVariable Is Nothing Then
                lListViewItem.SubItems(0).Text = SetDisplayStyles(lVariable.Text, lVariable.Name)
            End If
        Next
        SetToolTip()
    End Sub

    ''' <summary>
    ''' Enter copies the editor text into the cell and the row's selection, and Escape hides the
    ''' editor. The cell text decides whether cmdOk_Click processes the row.
    ''' </summary>
    Private Sub txtValue_KeyPress(ByVal iSender As Object, ByVal iEventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtValue.KeyPress
        If iEventArgs.KeyChar = System.Convert.ToChar(Keys.Enter) Then
            SetEditedValue()
            txtValue.Hide()
        End If
        If iEventArgs.KeyChar = System.Convert.ToChar(Keys.Escape) Then
            txtValue.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Leaving the editor also commits, so clicking elsewhere keeps the typed text.
    ''' </summary>
    Private Sub txtValue_LostFocus(ByVal iSender As Object, ByVal iEventArgs As System.EventArgs) Handles txtValue.LostFocus
        SetEditedValue()
        txtValue.Hide()
    End Sub

    ''' <summary>
    ''' The typed text becomes the row's only selection, as the variable screen hands over a text
    ''' box: cmdOk_Click personalizes its low text.
    ''' </summary>
    Private Sub SetEditedValue()
        ' Relies on pSelectedItem and pSubItemSelected as set by the double-click that opened the
        ' editor.
        pSelectedItem.SubItems(pSubItemSelected).Text = txtValue.Text
        Dim lVarSelections As VariableSelections = CType(pSelectedItem.Tag, VariableSelections)
        Dim lSelectedValue As ISelFullSelectedValue = New SelSelectedValue
        lSelectedValue.ValueLowText = txtValue.Text
        lVarSelections.Selections = New SelSelectedValues("dummy")
        lVarSelections.Selections.Add(lSelectedValue)
        ' The structure read from the Tag is a copy, so it must be stored back for the new
        ' selection to reach cmdOk_Click.
        pSelectedItem.Tag = lVarSelections
    End Sub
#End Region

    ''' <summary>
    ''' Scales both panels with the form against the widths recorded in Load. For example, a form
    ''' going from 600 to 900 gives a scale of 0.667, so a 280-wide left panel becomes 420. Before
    ''' Load, pWidth is 0, which makes the scale 0 and skips the resize.
    ''' </summary>
    Private Sub ResizeControls()
        Dim lScale As Double = pWidth / Me.Width
        If lScale <> 0 Then
            pnlLeft.Width = pLeftWidth / lScale
            pnlRight.Width = pRightWidth / lScale
        End If
    End Sub
    Private Sub HRealignFromNewLeftWidth(ByVal iNewLeftWidth As Integer, ByVal iNewLeftHeight As Integer)

    End Sub

    ''' <summary>
    ''' Reference widths recorded in Load, once the form has scaled to its font.
    ''' </summary>
    Private pWidth As Integer
    Private pLeftWidth, pRightWidth As Integer
    ''' <summary>
    ''' Each resize, including those before Load, goes through ResizeControls.
    ''' </summary>
    Private Sub BExVarPersonalize_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ResizeControls()
    End Sub
    Private Sub ltvAvailableVariables_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ltvAvailableVariables.Resize

    End Sub
End Class
#End Region
