' Builds and runs a modal dialog where the user enters values for the query variables of a
' BExVariables container and manages saved variants of those values. On Load, and after each
' server round trip, BuildScreenControls lays out one row per shown variable. The rows are sorted
' by Rank and grouped by handle, and each row is a description label plus either a selector
' dropdown or a text box. SetSelectorContext copies each variable's values into its dropdown, and
' SetVariableContainer copies the controls' values back into the variables before every server
' call, storing each dropdown's display format in a table shared by all instances. A lost
' connection or an unhandled exception ends the dialog with Abort and leaves the exception in Tag.
#Region "Imports"

Imports com.sap.bi.et.common
Imports com.sap.bi.et.Communication
Imports com.sap.bi.et.analyzer.api
Imports com.sap.bi.et.analyzer.api.variables
Imports com.sap.bi.et.selector
Imports com.sap.bi.et.selector.api
Imports com.sap.bi.et.selector.BExSelectorDialog
#End Region

''' <summary> 
''' Class BExVarScreen 
''' </summary> 
''' <remarks></remarks> 
Public NotInheritable Class BExVarScreen

    ''' <summary>
    ''' Each of these holds only the row control created last; the Render methods reassign them for
    ''' every row, and the rows themselves are found again later by scanning pnlAreaMiddle.Controls.
    ''' </summary>
    Private WithEvents plblVariableDescription As System.Windows.Forms.Label
    Private WithEvents pgrpVariables As System.Windows.Forms.GroupBox
    Private WithEvents pSelDropDown As SelUICtrlDDBox
    Private WithEvents ptxtVariable As System.Windows.Forms.TextBox
    ''' <summary>
    ''' pLocX and pLocY give the position of the next row inside pnlAreaMiddle, and pLocY also
    ''' drives how far the form grows; pCount takes the container's count on each build.
    ''' </summary>
    Private pLocX, pLocY, pCount As Integer
    Private pVariables As BExVariables
    Private pQueryTitle As String
    Private pCheckErrors As BExServerError
    Private pSelectedVariant As String
    ''' <summary>
    ''' Set once the user has changed the selections of a loaded variant; while it is True,
    ''' SelSelectionChanged stops comparing, and builds, variant changes and successful saves clear
    ''' it.
    ''' </summary>
    Private pSelChanged As Boolean
    ''' <summary>
    ''' Shared by every instance of this form in the process. It maps a variable's presentation key
    ''' to the display format last used for its dropdown, so a screen built later starts with that
    ''' format.
    ''' </summary>
    Private Shared pSessionValues As New Hashtable

    ''' <summary>
    ''' Written only by BExTechTextDisplay1_DisplayModeChanged and read by RenderDropdown for rows
    ''' built afterwards.
    ''' </summary>
    Private pDisplayMode As SELTPresentation = SELTPresentation.SEL_TPRESP_UNDEFINED

    Private pTechnicalNames As Boolean
    ''' <summary>
    ''' Designer-time form size, middle-panel size, placeholder group size and footer position are
    ''' captured in Load before the first build, so that InitSizes can restore that layout before
    ''' each rebuild.
    ''' </summary>
    Private pMySize As New Drawing.Size
    Private pAreaMiddleSize As Drawing.Size
    Private pGrpVariablesSize As Drawing.Size
    Private pFooterLocation As New System.Drawing.Point
    ''' <summary>
    ''' Number of variables left unrendered by the previous build; when a new build counts a
    ''' different number, the form gets a hide/show repaint.
    ''' </summary>
    Private pPersVarCount As Integer
    ''' <summary>
    ''' Hierarchy name from the last ContextNeed call; SetSelectorContext stamps it on node values,
    ''' so node rows built later carry the hierarchy that was seen last.
    ''' </summary>
    Private pActiveHierName As String
    ''' <summary>
    ''' Vertical step per row in pixels; pLocY grows by this after each row, and the first-group
    ''' test compares pLocY against it.
    ''' </summary>
    Private Const cIncrementValue As Integer = 30
    ''' <summary>
    ''' Once pLocY reaches this many pixels, new rows and group captions stop enlarging the form,
    ''' and after the loop the panel is widened instead.
    ''' </summary>
    Private Const cMaximumSize As Integer = 600
    Private Const cVariableDescWidth As Integer = 200
    Private Const cVariableDescHeight As Integer = 24
    Private Const cVariableDDWidth As Integer = 280
    Private Const cVariableDDHeight As Integer = 21
    Private Const cInitialLocationX As Integer = 8
    Private Const cInitialLocationY As Integer = 16
    ''' <summary>
    ''' Horizontal offset of the dropdown or text box from its row's label, 20 px more than the 200
    ''' px label width.
    ''' </summary>
    Private Const cLocDiffBetweenDescAndDD As Integer = 220
    ''' <summary>
    ''' Suffix appended to a variable name to build its key in SessionValues.
    ''' </summary>
    Private Const cVarPresentationFormat As String = "PRES_FORMAT"

#Region "Api's"
    'to stop the redraw when for a better performance
    Private Declare Function SendMessage Lib "user32.dll" Alias "SendMessageA" (ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    ''' <summary>
    ''' Win32 WM_SETREDRAW: wParam 0 suspends painting of the window and 1 resumes it, and
    ''' BuildScreenControls brackets its layout work with these two calls.
    ''' </summary>
    Private Const WM_SETREDRAW As Integer = 11
#End Region

#Region "Construction"

    ''' <summary>
    ''' Leaves VariableContainer unset and skips Init; the container must be assigned before the
    ''' form loads, because Load reads pVariables at once.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Sets the row origin, localizes texts and icons, and then takes the container. It also
    ''' subscribes this instance to process-wide and UI-thread unhandled-exception events, so such a
    ''' failure ends this dialog with Abort.
    ''' </summary>
    Public Sub New(ByVal iVariableContainer As BExVariables)
        MyBase.New()
        InitializeComponent()
        pLocX = cInitialLocationX
        pLocY = cInitialLocationY

        Init()
        pVariables = iVariableContainer

        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf AppDomainUnhandledException
        AddHandler Application.ThreadException, AddressOf OnGuiUnhandledException
    End Sub
#End Region

#Region "Properties"

    Friend Property VariableContainer() As BExVariables
        Get
            Return pVariables
        End Get
        Set(ByVal Value As BExVariables)
            pVariables = Value
        End Set
    End Property
    Friend Property SelectedVariant() As String
        Get
            Return pSelectedVariant
        End Get
        Set(ByVal Value As String)
            pSelectedVariant = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' ExceptionObject is typed Object and need not be an Exception, so any other object is
    ''' replaced by a new Exception carrying the sender's text.
    ''' </summary>
    Private Sub AppDomainUnhandledException(ByVal iSender As System.Object, ByVal iEventArgs As UnhandledExceptionEventArgs)
        If TypeOf iEventArgs.ExceptionObject Is Exception Then
            HandleUnhandledException(CType(iEventArgs.ExceptionObject, Exception))
        Else
            HandleUnhandledException(New Exception(iSender.ToString))
        End If
    End Sub

    ''' <summary>
    ''' If no variable would be shown, meaning none is COMMON and personalized ones are hidden, the
    ''' values are submitted at once and the dialog returns OK without drawing any rows.
    ''' </summary>
    Private Sub BExVarScreen_Load(ByVal iSender As System.Object, ByVal iEventArgs As System.EventArgs) Handles MyBase.Load
        Dim lControlsHaveToBeSet As Boolean = True
        ' Any single shown variable clears the flag, so walking the list in reverse does not
        ' change the result.
        For lIndex As Integer = pVariables.SingleVariables.Count - 1 To 0 Step -1
            Dim lVariable As BExVariable = CType(CType(pVariables.SingleVariables, SortedList).GetByIndex(lIndex), BExVariable)
            If lVariable.Personalized = BExVariable.VariablePersonalization.COMMON Or pVariables.Application.ShowPersVariable Then
                lControlsHaveToBeSet = False
            End If
        Next
        If lControlsHaveToBeSet Then
            pVariables.SubmitVariables()
            Me.DialogResult = DialogResult.OK
            Return
        End If

        'to get the size of the screen when opened by ourself
        pMySize = Me.Size
        pAreaMiddleSize = Me.pnlAreaMiddle.Size
        pGrpVariablesSize = Me.grpVariables.Size
        pFooterLocation = pnlFooter.Location
        ' BuildScreenControls may itself submit and set DialogResult to OK when no row gets
        ' rendered; LoadVariants still runs afterwards.
        BuildScreenControls()
        LoadVariants()
    End Sub

    ''' <summary>
    ''' Lays out one row per shown variable. With iClearAndBuild the old rows are disposed and the
    ''' designer layout is restored first; every rebuild after a server call passes True, and Load
    ''' does not. Variables hidden because they are personalized, or because their data provider
    ''' reuses saved values, are counted in lPersVarCount instead of being drawn.
    ''' </summary>
    Private Sub BuildScreenControls(Optional ByVal iClearAndBuild As Boolean = False)
        Dim lNoRowRendered As Boolean
        Dim lIndex As Integer
        Dim lPersVarCount As Integer
        Dim lGroupTop As Integer
        Dim lLastHandle As String
        Dim lVarScreenNeeded As Boolean
        Dim lMidpartHide As Boolean
        Dim lRepaint As Boolean

        lPersVarCount = 0
        lGroupTop = 0
        lNoRowRendered = True
        lRepaint = False
        lMidpartHide = False
        lVarScreenNeeded = True
        pSelChanged = False

        Me.Cursor = Cursors.WaitCursor
        '***Stop drawing
        SendMessage(Me.Handle, WM_SETREDRAW, 0, 0)

        If Not pVariables Is Nothing Then
            pCount = pVariables.Count

            ' Rebuilds pass True so the old rows are removed before new ones are placed from
            ' cInitialLocationY again.
            If iClearAndBuild Then InitSizes()
            Dim lSingleVariable As BExVariable
            Dim lNextVariable As BExVariable
            ' A copy is sorted so the container's own list keeps its order. The bubble sort swaps
            ' values between positions while the keys stay in place, so afterwards only the index
            ' order follows Rank. For example, ranks 3, 1, 2 become 1, 2, 3 after two passes, and
            ' the strict < keeps equal ranks in their original order.
            Dim lTempSortList As New SortedList(pVariables.SingleVariables)
            For liter As Integer = 0 To lTempSortList.Count - 2

                For jLoopIndex As Integer = 0 To lTempSortList.Count - 2 - liter
                    lSingleVariable = CType(lTempSortList.GetByIndex(jLoopIndex), BExVariable)
                    lNextVariable = CType(lTempSortList.GetByIndex(jLoopIndex + 1), BExVariable)

                    If lNextVariable.Rank < lSingleVariable.Rank Then
                        lTempSortList.SetByIndex(jLoopIndex, lTempSortList.GetByIndex(jLoopIndex + 1))
                        lTempSortList.SetByIndex(jLoopIndex + 1, lSingleVariable)

                    End If
                Next
            Next

            ' The reuse check below runs only when the screen is not forced and
            ' SetVarValuesFromRange holds text; in every other case lMidpartHide stays False for
            ' all variables.
            If VariableContainer.Application.Properties.ForceVarScreen Then
                lVarScreenNeeded = True
            Else
                lVarScreenNeeded = (VariableContainer.Application.Properties.SetVarValuesFromRange.Equals(""))
            End If
            For lIndex = 0 To lTempSortList.Count - 1

                lSingleVariable = CType(lTempSortList.GetByIndex(lIndex), BExVariable)
                'The check avoids calling SaveAndReuseVariable(), which is rather expensive
                If Not lVarScreenNeeded Then
                    ' In this case lMidpartHide is recomputed for every variable from that
                    ' variable's own data provider.
                    lMidpartHide = SaveAndReuseVariable(lSingleVariable.Handle)
                End If
                ' A variable is drawn when reuse does not hide it and it is either COMMON or
                ' personalized variables are being shown.
                If lMidpartHide = False And (lSingleVariable.Personalized = BExVariable.VariablePersonalization.COMMON Or pVariables.Application.ShowPersVariable) Then
                    lNoRowRendered = False
                    ' A new group box starts whenever the handle changes from the previous drawn
                    ' row, so after the Rank sort a handle that reappears after another handle
                    ' gets a second box.
                    If lLastHandle <> lSingleVariable.Handle Then
                        lLastHandle = lSingleVariable.Handle
                        pgrpVariables = New GroupBox
                        Me.pgrpVariables.FlatStyle = System.Windows.Forms.FlatStyle.System
                        ' The first group sits at the top of the panel. Later groups start 2 px
                        ' below the current row and push their rows 18 px down to clear the
                        ' caption. Example: rows at 16 and 46 leave pLocY at 76, so the next box
                        ' starts at 78 and its first row at 94. Below cMaximumSize the footer and
                        ' the form move down by those 18 px too, as they do for a row.
                        If pLocY > cIncrementValue Then
                            Me.pgrpVariables.Location = New System.Drawing.Point(0, pLocY + 2)
                            lGroupTop = pLocY + 2
                            pLocY = pLocY + 18
                            If pLocY < cMaximumSize Then
                                Me.pnlFooter.Location = New System.Drawing.Point(Me.pnlFooter.Location.X, Me.pnlFooter.Location.Y + 18)
                                Me.Size = New System.Drawing.Size(Me.Width, Me.Height + 18)
                            End If
                        Else
                            Me.pgrpVariables.Location = New System.Drawing.Point(0, 0)
                        End If
                        ' The group box and the row controls are all direct children of
                        ' pnlAreaMiddle, not of each other, which is why every later scan of
                        ' pnlAreaMiddle.Controls finds the rows.
                        Me.pnlAreaMiddle.Controls.Add(pgrpVariables)
                    End If

                    ' Calendar day and calendar week variables get a plain text box; every other
                    ' type gets a selector dropdown.
                    RenderDescription(lSingleVariable)
                    If lSingleVariable.VarType <> BExVariable.VariableType.CalendarDay _
                        AndAlso lSingleVariable.VarType <> BExVariable.VariableType.CalendarWeek Then
                        RenderDropdown(lSingleVariable)
                    Else
                        RenderTextBox(lSingleVariable)
                    End If
                    ' Example: a first row drawn at 16 moves pLocY to 46. ResizeScreen then makes
                    ' the panel 47 px high, and the group box becomes 46 px high (46 minus an
                    ' lGroupTop of 0).
                    pLocY = pLocY + cIncrementValue
                    If pLocY < cMaximumSize Then
                        ResizeScreen()
                        Me.pgrpVariables.Size = New System.Drawing.Size(Me.pnlAreaMiddle.Width - 9, pLocY - lGroupTop)
                        Trace.WriteLine(pgrpVariables.Top & "-------" & pgrpVariables.Left & "-------")
                    Else
                        ' Past cMaximumSize the form stops growing, but the group box still
                        ' stretches to cover all its rows.
                        Me.pgrpVariables.Size = New System.Drawing.Size(Me.pnlAreaMiddle.Width - 9, pLocY - lGroupTop)
                    End If
                    ' Sending the box to the back keeps the row controls, which are its siblings,
                    ' drawn above it.
                    Me.pgrpVariables.SendToBack()

                    ' Rows without a query title are captioned as common variables. Other rows
                    ' show the query title, followed by the data provider name in brackets when a
                    ' provider matches the handle. The caption is rewritten for every row, so the
                    ' group's last row decides it.
                    If lSingleVariable.QueryTitle = "" Then
                        Me.pgrpVariables.Text = BExVariableTexts.CommonVariables
                    Else
                        Dim lDPName As String = GetDPName(lSingleVariable.Handle)
                        If lDPName <> "" Then
                            Me.pgrpVariables.Text = lSingleVariable.QueryTitle & " (" & lDPName & ")"
                        Else
                            Me.pgrpVariables.Text = lSingleVariable.QueryTitle
                        End If
                    End If
                Else
                    ' Counts the variables left off the screen, for the repaint test below.
                    lPersVarCount = lPersVarCount + 1
                End If    '    If lMidpartHide = False Then

            Next
            ' When the rows overflow cMaximumSize, the panel is widened by 10 px and the form by
            ' 15 px, once per build.
            If pLocY > cMaximumSize Then
                pnlAreaMiddle.Width = pnlAreaMiddle.Width + 10
                Me.Size = New System.Drawing.Size(Me.Width + 15, Me.Height)
            End If

            ' lRepaint requests a hide/show after drawing resumes. This happens when the number
            ' of unrendered variables changed or the form is not centred on the primary screen.
            If Not (lPersVarCount = pPersVarCount) Or (Not (Me.Top = (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height - Me.Height) / 2) Or Not (Me.Left = (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width - Me.Width) / 2)) Then
                lRepaint = True
                pPersVarCount = lPersVarCount
            End If

            ' When no row was rendered, the values are submitted without showing anything, and the
            ' dialog ends with OK.
            If lNoRowRendered Then
                pVariables.SubmitVariables()
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Return
            End If    '    If lNoRowRendered = True Then

            ' Keeps the query title of the last variable in Rank order.
            pQueryTitle = lSingleVariable.QueryTitle

            ' The designer's placeholder group is hidden once real rows exist.
            Me.grpVariables.Visible = False
        End If

        ' Centres the form on the primary screen; the / operator yields a Double, which is
        ' converted into the Integer property.
        Me.Top = (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height - Me.Height) / 2
        Me.Left = (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width - Me.Width) / 2

        '***Start drawing
        SendMessage(Me.Handle, WM_SETREDRAW, 1, 0)

        ' Hiding and showing the form again forces a full repaint after redraw was suspended, and
        ' focus then returns to it.
        If lRepaint Then
            lRepaint = False
            Me.Visible = False
            Me.Visible = True
            Me.Focus()
        End If

        Me.Refresh()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Returns the save-and-reuse setting of the first data provider whose request handle equals
    ''' iHandle, looked up in DPListSaveAndReuseVar by that provider's name; returns False when no
    ''' provider matches.
    ''' </summary>
    Private Function SaveAndReuseVariable(ByVal iHandle As String) As Boolean
        For Each lDataProvider As BExDataProvider In VariableContainer.Application.DataProviders
            If lDataProvider.Request.Handle.Equals(iHandle) Then
                If CBool(VariableContainer.Application.Properties.DPListSaveAndReuseVar.Item(lDataProvider.name)) Then
                    Return True
                Else
                    Return False
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Toggles the three main buttons together; the variant actions disable them around server
    ''' calls and re-enable them in their Finally blocks.
    ''' </summary>
    Private Sub ButtonsEnabled(ByVal iEnabled As Boolean)
        cmdCancel.Enabled = iEnabled
        cmdOk.Enabled = iEnabled
        cmdCheck.Enabled = iEnabled
        SetToolTip()
    End Sub
    ''' <summary>
    ''' Writes the on-screen values into the variables, asks the server to check them and shows any
    ''' messages. It then rebuilds the rows and the variant list from the checked container. It
    ''' returns Cancel when the check fails and otherwise the default DialogResult, None, and the
    ''' callers shown here ignore the result.
    ''' </summary>
    Private Function CheckVariables() As System.Windows.Forms.DialogResult
        SetVariableContainer()

        Dim lResult As DialogResult
        Dim lIsChecked As Boolean

        lIsChecked = pVariables.CheckVariables()
        DisplayErrors()
        BuildScreenControls(True)
        LoadVariants()
        If Not lIsChecked Then
            Return DialogResult.Cancel
        End If
        Return lResult
    End Function

    ''' <summary>
    ''' When the selected entry is marked Changed, the list is left as it is. Otherwise the first
    ''' marked entry is replaced by a new unmarked entry, added at the end of the list, whose text
    ''' is cut before its last "(Changed)". For example, "Sales(Changed)" becomes "Sales". A text
    ''' that starts with the marker is kept whole, because only a position above 0 cuts.
    ''' </summary>
    Private Sub SetChangedFalse()
        Dim lEntry As ComboBoxEntry
        lEntry = CType(cmbVariantList.SelectedItem, ComboBoxEntry)
        If lEntry.Changed Then
            Return
        End If
        For Each lEntry In cmbVariantList.Items
            If lEntry.Changed Then
                Exit For
            End If
        Next
        Dim lKey, lText As String
        Dim lPos As Int32
        lKey = lEntry.Key
        lText = lEntry.ToString()
        cmbVariantList.Items.Remove(lEntry)
        lPos = lText.LastIndexOf("(Changed)")

        If lPos > 0 Then
            lText = lText.Substring(0, lPos)
        End If
        lEntry = New ComboBoxEntry(lKey, lText)
        lEntry.Text = lText
        lEntry.Changed = False
        cmbVariantList.Items.Add(lEntry)
    End Sub

    ''' <summary>
    ''' Picking a variant resets the change-tracking baseline first, so the values loaded from the
    ''' variant become the new baseline and are not reported as a user change.
    ''' </summary>
    Private Sub cmbVariantList_SelectedValueChanged(ByVal iSender As Object, ByVal iEventArgs As System.EventArgs) Handles cmbVariantList.SelectedValueChanged
        pSelectionPrev = New SelSelectedValues("dummy")
        pSenderTechNamePrev = ""
        pSelChanged = False
        SetValuesFromVariant()
        EnableDisablePics()
    End Sub

    ''' <summary>
    ''' A still-open error window is closed before the dialog itself.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal iSender As System.Object, ByVal iEventArgs As System.EventArgs) Handles cmdCancel.Click
        If Not (pCheckErrors Is Nothing) Then
            If pCheckErrors.Visible Then
                pCheckErrors.Close()
                pCheckErrors = Nothing
            End If
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' A lost connection ends the dialog with Abort and hands the exception to the caller through
    ''' Tag; the other server-calling handlers follow the same pattern.
    ''' </summary>
    Private Sub cmdCheck_Click(ByVal iSender As System.Object, ByVal iEventArgs As System.EventArgs) Handles cmdCheck.Click
        Try
            CheckVariables()
        Catch ex As BExApplication.BExConnectionLostException
            Me.Tag = ex
            Me.DialogResult = DialogResult.Abort
        End Try
    End Sub

    Private Sub cmdDeleteVariant_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeleteVariant.Click
        DeleteVariant()
    End Sub

    Private Sub cmdPersonalizeVariables_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        PersonalizeVariables()
    End Sub

    ''' <summary>
    ''' Submits the on-screen values, and the container that comes back replaces pVariables, so the
    ''' Submitted test and any rebuild read that container. When submission did not go through, the
    ''' rows are rebuilt from it so the screen reflects the server's state.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal iSender As System.Object, ByVal iEventArgs As System.EventArgs) Handles cmdOk.Click
        Try
            SetVariableContainer()

            pVariables = pVariables.SubmitVariables
            DisplayErrors()
            If VariableContainer.Submitted Then
                Me.Close()
                Me.DialogResult = DialogResult.OK
            Else
                BuildScreenControls(True)
                LoadVariants()

            End If
        Catch ex As BExApplication.BExConnectionLostException
            Me.Tag = ex
            Me.DialogResult = DialogResult.Abort
        End Try
    End Sub

    Private Sub cmdSaveVariant_Click(ByVal iSender As System.Object, ByVal iEventArgs As System.EventArgs) Handles cmdSaveVariant.Click
        SaveVariant()
    End Sub


    ''' <summary>
    ''' List item for cmbVariantList. Key is the variant handle used in server calls, and Text is
    ''' the display name, which ToString returns so the combo box shows it. Changed is read and
    ''' cleared by SetChangedFalse.
    ''' </summary>
    Private Class ComboBoxEntry
        Private pKey, pText As String
        Private pChanged As Boolean

        Public ReadOnly Property Key() As String
            Get
                Return pKey
            End Get
        End Property

        Public Property Changed() As Boolean
            Get
                Return pChanged
            End Get
            Set(ByVal Value As Boolean)
                pChanged = Value
            End Set
        End Property

        Public Sub New(ByVal iKey As String, ByVal iText As String)
            MyBase.New()
            pKey = iKey
            pText = iText
        End Sub

        Public Property Text() As String
            Get
                Return pText
            End Get
            Set(ByVal Value As String)
                pText = Value
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return pText
        End Function

    End Class


    ''' <summary>
    ''' Runs when a dropdown asks for its selector context. It first writes all current values into
    ''' the variables, then fetches the value-help parameters and the active hierarchy for the
    ''' dropdown's variable. It then installs a new context that carries the dropdown's current
    ''' selections. Any failure ends the dialog with Abort and the exception in Tag.
    ''' </summary>
    Private Sub ContextNeed(ByVal iSender As Object)
        Dim lActiveHierarchy As BExVariables.ActiveHierarchy = New BExVariables.ActiveHierarchy
        Dim lNewContext As SelContext
        Dim lDateFormat As System.Globalization.DateTimeFormatInfo
        Dim lHierDate As Date
        Dim lCurrentDropDown As SelUICtrlDDBox
        Dim lBExVariable As BExVariable
        Dim lF4Parameter As SelVHParameters

        Try
            SetVariableContainer()

            lCurrentDropDown = CType(iSender, SelUICtrlDDBox)
            lBExVariable = CType(lCurrentDropDown.Tag, BExVariable)
            lF4Parameter = pVariables.GetF4Parameters(lBExVariable.name, lActiveHierarchy)
            pActiveHierName = lActiveHierarchy.Name
            Dim lCultureInfo As Globalization.CultureInfo
            ' CreateSpecificCulture returns a new, writable culture, so overriding its short date
            ' pattern leaves the thread's culture untouched, and the "d" format then parses an
            ' eight-digit year, month, day string. Without a hierarchy date, lHierDate keeps the
            ' default Date value.
            lCultureInfo = System.Globalization.CultureInfo.CreateSpecificCulture(System.Threading.Thread.CurrentThread.CurrentCulture.Name)
            lDateFormat = lCultureInfo.DateTimeFormat
            lDateFormat.ShortDatePattern = "yyyyMMdd"
            If Not (lActiveHierarchy.HierDate Is Nothing) AndAlso lActiveHierarchy.HierDate <> "" Then lHierDate = [Date].ParseExact(lActiveHierarchy.HierDate, "d", lDateFormat)
            lNewContext = com.sap.bi.et.selector.api.SELContextFactory.GetDefaultContext(lCurrentDropDown.SelectorContext.SelectionObject, _
                                                                                         lF4Parameter, _
                                                                                         lActiveHierarchy.Name, _
                                                                                         lActiveHierarchy.Version, _
                                                                                         lHierDate, _
                                                                                         "")
            ' Node variables are opened as hierarchy selections, as in SetSelectorContext.
            If lBExVariable.VarType = BExVariable.VariableType.Node Then
                lNewContext.SelectorType = SELTSelectorType.SEL_TYPE_HIERARCHY_SELECTION
                lNewContext.ValueSource = New SelHierMetaData
            End If
            lNewContext.SelectionObject.MaxRows = 100
            ' The display format comes from the shared session table, so value help uses the
            ' format that SetVariableContainer last stored for this variable.
            lNewContext.DisplayFormat = GetPresentationFormat(lBExVariable.name)
            ' Every current selection is tagged with the hierarchy. It gets "!FLATLIST" with the
            ' low flag when no active hierarchy name came back, and otherwise that name with the
            ' high flag.
            For lIndex As Int32 = 0 To lCurrentDropDown.Selections.Count - 1
                If pActiveHierName Is Nothing Then
                    lCurrentDropDown.Selections(lIndex).HierName = "!FLATLIST"
                    lCurrentDropDown.Selections(lIndex).HierNameFlag = SELTLowHighFlag.SEL_TLHFLAG_LOW
                Else
                    lCurrentDropDown.Selections(lIndex).HierName = pActiveHierName
                    lCurrentDropDown.Selections(lIndex).HierNameFlag = SELTLowHighFlag.SEL_TLHFLAG_HIGH
                End If
            Next
            lNewContext.Selections = lCurrentDropDown.Selections
            lCurrentDropDown.SelectorContext = lNewContext
            ' MetaDataLoaded is cleared so that the selector reloads its metadata for the new
            ' context.
            CType(lCurrentDropDown.SelectorContext.SelectionObject, ISelAttribute).MetaDataLoaded = False

        Catch ex As Exception
            Me.DialogResult = DialogResult.Abort
            Me.Tag = ex
        End Try
    End Sub
    ''' <summary>
    ''' Closes a previous error window if it is still visible, then shows the container's messages
    ''' modally; with no messages nothing opens. Callers test Messages themselves afterwards.
    ''' </summary>
    Private Sub DisplayErrors()
        If Not (pCheckErrors Is Nothing) Then
            If pCheckErrors.Visible Then
                pCheckErrors.Close()
                pCheckErrors = Nothing
            End If
        End If
        If VariableContainer.Messages.Count > 0 Then
            pCheckErrors = New BExServerError(pVariables.Messages)

            pCheckErrors.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Asks for confirmation, then deletes the selected variant on the server by its key and
    ''' removes its entry. The Finally block re-enables the buttons and refreshes the icon states,
    ''' also when the user answers No or the connection is lost.
    ''' </summary>
    Private Sub DeleteVariant()
        If Me.cmbVariantList.SelectedItem Is Nothing Then Return
        Try
            Dim lEntry As ComboBoxEntry
            lEntry = CType(Me.cmbVariantList.SelectedItem, ComboBoxEntry)
            Dim lKey As String = lEntry.Key
            If Microsoft.VisualBasic.MsgBoxResult.Yes = MsgBox(BExVariableTexts.DoYouWantToDeleteV1Variant(cmbVariantList.Text), MsgBoxStyle.YesNo, BExVariableTexts.DeleteVariant) Then
                ButtonsEnabled(False)
                pVariables.DeleteVariant(lKey)
                Me.cmbVariantList.Items.Remove(lEntry)
                pSelectedVariant = ""
                cmbVariantList.Text = ""
            End If
        Catch ex As BExApplication.BExConnectionLostException
            Me.DialogResult = DialogResult.Abort
            Me.Tag = ex
        Finally
            ButtonsEnabled(True)
            EnableDisablePics()
        End Try
    End Sub

    ''' <summary>
    ''' Save is disabled here in both branches, and only SelSelectionChanged enables it after a real
    ''' change. Properties and Delete need a selected entry with non-empty text, so the blank first
    ''' item counts as no variant.
    ''' </summary>
    Private Sub EnableDisablePics()
        If Not cmbVariantList.SelectedItem Is Nothing AndAlso cmbVariantList.SelectedItem.ToString() <> "" Then
            cmdSaveVariant.Enabled = False
            cmdProperties.Enabled = True
            cmdDeleteVariant.Enabled = True
        Else
            cmdSaveVariant.Enabled = False
            cmdProperties.Enabled = False
            cmdDeleteVariant.Enabled = False
        End If

        SetToolTip()

    End Sub

    ''' <summary>
    ''' Returns the name of the first data provider whose request handle equals the given handle. No
    ''' match, or any exception while walking the providers, gives an empty string, and the group
    ''' caption then has no brackets.
    ''' </summary>
    Private Function GetDPName(ByVal iVariableHandle As String) As String
        Try
            For Each lDataProvider As BExDataProvider In pVariables.Application.DataProviders
                If lDataProvider.Request.Handle = iVariableHandle Then Return lDataProvider.name
            Next
        Catch ex As Exception
            Return ""
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Called after each row while pLocY is below cMaximumSize. The panel becomes pLocY + 1 px
    ''' high, and the footer and form move down by 35 px, the 30 px row step plus 5.
    ''' </summary>
    Private Sub ResizeScreen()
        Me.pnlAreaMiddle.Size = New System.Drawing.Size(Me.pnlAreaMiddle.Width, pLocY + 1)
        If pLocY < cMaximumSize Then
            Me.pnlFooter.Location = New System.Drawing.Point(Me.pnlFooter.Location.X, Me.pnlFooter.Location.Y + cIncrementValue + 5)
            Me.Size = New System.Drawing.Size(Me.Width, Me.Height + cIncrementValue + 5)
        Else
            Me.pnlFooter.Location = New System.Drawing.Point(Me.pnlFooter.Location.X, Me.pnlFooter.Location.Y + cIncrementValue + 5)
            Me.Size = New System.Drawing.Size(Me.Width, Me.Height + cIncrementValue + 5)
        End If

    End Sub
    ''' <summary>
    ''' Sets localized captions, tooltips, accessible names and help text, and assigns icons from
    ''' the shared image list by index. The picture-box twins of the variant buttons are hidden, and
    ''' Save, Delete and Properties start disabled.
    ''' </summary>
    Private Sub Init()
        lblAvailableVariants.Text = BExVariableTexts.AvailableVariants
        cmdOk.Text = BExVariableTexts.Ok
        cmdCancel.Text = BExVariableTexts.Cancel
        cmdCheck.Text = BExVariableTexts.Check
        cmdHelp.Text = BExVariableTexts.Help
        Me.Text = BExVariableTexts.SelectValuesForVariables

        SetToolTip()
        SetAccessibleNames()

        hlpVarScreen.SetHelpString(Me.cmbVariantList, BExVariableTexts.TheListOfVariantsForTheUser)
        hlpVarScreen.SetShowHelp(Me.cmbVariantList, True)
        cmdSaveVariant.Image = BExSharedImageList.SmallImageList.Images(25)
        cmdSaveVariant.Enabled = False
        pcbSaveVariant.Visible = False

        cmdDeleteVariant.Image = BExSharedImageList.SmallImageList.Images(10)
        cmdDeleteVariant.Enabled = False
        pcbDeleteVariant.Visible = False

        cmdPersonalize.Image = BExSharedImageList.SmallImageList.Images(11)
        cmdPersonalize.Enabled = True
        pcbPersonalized.Visible = False

        cmdProperties.Image = BExSharedImageList.SmallImageList.Images(29)
        cmdProperties.Enabled = False
        pcbProperties.Visible = False

        cmdSaveAs.Image = BExSharedImageList.SmallImageList.Images(26)
        cmdSaveAs.Enabled = True
        pcbSaveAs.Visible = False

    End Sub

    ''' <summary>
    ''' Restores the layout captured in Load, so Load must have run first. Controls.Clear also takes
    ''' the placeholder group out of the panel, and it stays hidden.
    ''' </summary>
    Private Sub InitSizes()
        ' The removed row controls are disposed, all but the designer's placeholder group box.
        For Each lControl As Control In Me.pnlAreaMiddle.Controls.Cast(Of Control).ToArray()
            If lControl IsNot Me.grpVariables Then lControl.Dispose()
        Next
        Me.pnlAreaMiddle.Controls.Clear()
        pLocX = cInitialLocationX
        pLocY = cInitialLocationY
        Me.pnlFooter.Location = Me.pFooterLocation
        Me.Size = Me.pMySize
        Me.pnlAreaMiddle.Size = Me.pAreaMiddleSize
        Me.grpVariables.Visible = False
    End Sub

    ''' <summary>
    ''' Only Single variables get an editable dropdown here. SetSelectorContext later makes
    ''' Hierarchy dropdowns editable as well, which holds because RenderDropdown calls this method
    ''' before it.
    ''' </summary>
    Private Function IsSelectorEditable(ByVal iVariable As BExVariable) As Boolean
        Dim lEditable As Boolean = False
        If Not (iVariable Is Nothing) Then
            If iVariable.VarType = BExVariable.VariableType.Single Then
                lEditable = True
            End If
        End If
        Return lEditable
    End Function

    ''' <summary>
    ''' Example: the variable "ABC" gives "ABCPRES_FORMAT", and Nothing gives the bare suffix.
    ''' </summary>
    Private Function GetPresentationKey(ByVal iVarId As String) As String
        Dim lKey As String = cVarPresentationFormat
        If Not (iVarId Is Nothing) Then
            lKey = iVarId & lKey
        End If
        Return lKey
    End Function

    ''' <summary>
    ''' Returns the display format stored for the variable, or SEL_TPRESP_UNDEFINED for a name that
    ''' is missing, blank or was never stored.
    ''' </summary>
    Private Function GetPresentationFormat(ByVal iVarId As String) As SELTPresentation

        Dim lPresentationFormat As SELTPresentation = SELTPresentation.SEL_TPRESP_UNDEFINED

        If iVarId Is Nothing OrElse Trim(iVarId) = String.Empty Then
            Return lPresentationFormat
        End If
        Dim lKey As String = GetPresentationKey(iVarId)
        If Not SessionValues(lKey) Is Nothing Then
            lPresentationFormat = CType(SessionValues(lKey), SELTPresentation)
        End If
        Return lPresentationFormat
    End Function

    Private Shared ReadOnly Property SessionValues() As Hashtable
        Get
            Return pSessionValues
        End Get
    End Property

    ''' <summary>
    ''' Common end for unhandled exceptions: the exception goes to Tag, the dialog result becomes
    ''' Abort, and BExXMessage raises the exception.
    ''' </summary>
    Private Sub HandleUnhandledException(ByVal iException As Exception)
        Me.Tag = iException
        Me.DialogResult = DialogResult.Abort
        BExXMessage.RaiseXMessage(iException)
    End Sub

    ''' <summary>
    ''' Reloads the variants from the server and refills the combo box. The list starts with a blank
    ''' item meaning no variant, followed by one entry per variant with the handle as key and the
    ''' name as text. The entry whose name equals pSelectedVariant is selected again, and because
    ''' Hashtable order is unspecified, the list order is not fixed.
    ''' </summary>
    Private Sub LoadVariants()
        Try
            pVariables.LoadVariants()

            If Not (pVariables.Variants Is Nothing) Then
                Dim lHashVariants As Hashtable = CType(pVariables.Variants, Hashtable)
                Dim lKey As String
                Dim lEntry As ComboBoxEntry
                cmbVariantList.Items.Clear()

                cmbVariantList.Items.Add("")
                For Each lKey In lHashVariants.Keys
                    lEntry = New ComboBoxEntry(lKey, CStr(lHashVariants(lKey)))

                    cmbVariantList.Items.Add(lEntry)
                    If Not (pSelectedVariant Is Nothing) Then
                        If pSelectedVariant <> "" Then
                            If pSelectedVariant = CStr(lHashVariants(lKey)) Then
                                cmbVariantList.SelectedItem = lEntry
                            End If

                        End If
                    End If
                Next
            End If
        Catch ex As BExApplication.BExConnectionLostException
            Me.DialogResult = DialogResult.Abort
            Me.Tag = ex
        End Try
    End Sub
    ''' <summary>
    ''' Applies the same handling to exceptions thrown on the UI thread.
    ''' </summary>
    Private Sub OnGuiUnhandledException(ByVal iSender As Object, ByVal iEventArgs As System.Threading.ThreadExceptionEventArgs)
        HandleUnhandledException(iEventArgs.Exception)
    End Sub

    Private Sub pcbDeleteVariant_Click(ByVal iSender As System.Object, ByVal iEventArgs As System.EventArgs) Handles pcbDeleteVariant.Click
        DeleteVariant()
    End Sub

    Private Sub pcbSaveVariant_Click(ByVal iSender As System.Object, ByVal iEventArgs As System.EventArgs) Handles pcbSaveVariant.Click
        SaveVariant()
    End Sub

    ''' <summary>
    ''' Adds the row's label at the current position. The "(*)" marker for IS_ENTRY and
    ''' PARAMETER_ENTRY variables is part of the text. The full text goes to the tooltip and the
    ''' accessible name, while the label shows a shortened copy, and Tag holds the variable.
    ''' </summary>
    Private Sub RenderDescription(ByVal iVariable As BExVariable)
        Dim sVariableDescription As String

        plblVariableDescription = New System.Windows.Forms.Label

        sVariableDescription = iVariable.Text

        ' The label must have its final size before AdjustTextForDisplay runs, because that method
        ' reads plblVariableDescription's width.
        Me.plblVariableDescription.Location = New System.Drawing.Point(pLocX, pLocY)
        Me.plblVariableDescription.Size = New System.Drawing.Size(cVariableDescWidth, cVariableDescHeight)

        If iVariable.EntryType = BExVariable.VariableEntryType.IS_ENTRY Or iVariable.EntryType = BExVariable.VariableEntryType.PARAMETER_ENTRY Then
            sVariableDescription = sVariableDescription & "(*)"
        End If

        Me.plblVariableDescription.Text = AdjustTextForDisplay(sVariableDescription)
        Me.plblVariableDescription.AccessibleName = sVariableDescription
        Me.plblVariableDescription.AccessibleRole = System.Windows.Forms.AccessibleRole.StaticText
        Me.plblVariableDescription.Tag = iVariable
        Me.ttpVariableScreen.SetToolTip(Me.plblVariableDescription, sVariableDescription)
        Me.pnlAreaMiddle.Controls.Add(Me.plblVariableDescription)

    End Sub

    ''' <summary>
    ''' Measures iText in the given font on the Graphics of a 1x1 bitmap and returns the rounded
    ''' width and height through the ByRef parameters; all GDI objects are disposed.
    ''' </summary>
    Private Sub GetWidthFromText(ByVal iText As String, ByVal iFontName As String, ByVal iFontSize As Single, ByRef eWidth As Integer, ByRef eHeight As Integer)
        Dim lFont As Font
        Dim lBitmap As Bitmap
        lFont = New Font(iFontName, iFontSize)
        lBitmap = New Bitmap(1, 1, Imaging.PixelFormat.Format32bppArgb)

        Dim lGraphics As Graphics = Graphics.FromImage(lBitmap)
        Dim lSize As SizeF = lGraphics.MeasureString(iText, lFont)
        eWidth = CInt(lSize.Width)
        eHeight = CInt(lSize.Height)
        lGraphics.Dispose()
        lBitmap.Dispose()
        lFont.Dispose()

    End Sub

    ''' <summary>
    ''' Shortens text that would not fit the current description label, measuring it in Arial 10
    ''' rather than the label's own font. The average width per character gives how many characters
    ''' overflow, and two more are dropped to make room for "...". Example: 260 px for 26 characters
    ''' in a 200 px label is 60 px over at 10 px per character, so 6 + 2 characters go and 18
    ''' characters plus "..." remain.
    ''' </summary>
    Public Function AdjustTextForDisplay(ByVal iText As String) As String
        Dim lRemainingLength, lWidthPerChar, lNumChars As Integer
        Dim lFontName As String = "Arial"
        Dim lFontSize As Integer = 10
        Dim lHeight As Integer
        Dim lBoxWidth As Integer = plblVariableDescription.Width
        Dim lTextLength As Integer
        GetWidthFromText(iText, lFontName, lFontSize, lTextLength, lHeight)

        If lTextLength > lBoxWidth Then
            lRemainingLength = lTextLength - lBoxWidth
            lWidthPerChar = CInt(lTextLength / iText.Length)
            lNumChars = CInt(lRemainingLength / lWidthPerChar)
            Return iText.Substring(0, iText.Length - (lNumChars + 2)) & "..."
        End If

        Return iText

    End Function

    ''' <summary>
    ''' Adds the row's selector dropdown to the right of the label. Tag, IsEditable, an empty
    ''' selection collection and the event handlers are all set before SetSelectorContext runs. That
    ''' method fills this collection from the variable's values and may override IsEditable.
    ''' </summary>
    Private Sub RenderDropdown(ByVal iVariable As BExVariable)
        Dim sVariableDescription As String

        sVariableDescription = iVariable.Text
        pSelDropDown = New SelUICtrlDDBox
        Me.pSelDropDown.Location = New System.Drawing.Point(pLocX + cLocDiffBetweenDescAndDD, pLocY)
        Me.pSelDropDown.Size = New System.Drawing.Size(cVariableDDWidth, cVariableDDHeight)

        If iVariable.EntryType = BExVariable.VariableEntryType.IS_ENTRY Or iVariable.EntryType = BExVariable.VariableEntryType.PARAMETER_ENTRY Then
            sVariableDescription = sVariableDescription & "(*)"
        End If

        Me.pSelDropDown.Tag = iVariable
        Me.pSelDropDown.AccessibleName = sVariableDescription
        Me.pSelDropDown.IsEditable = IsSelectorEditable(iVariable)
        ' With this the value is not lost when we click on a dropdown.
        Dim lSelection As ISelFullSelectedValues = New SelSelectedValues("dummy")
        Me.pSelDropDown.Selections = lSelection

        ' ContextNeeded builds value help on demand, and SelectionChanged tracks changes against a
        ' loaded variant.
        AddHandler Me.pSelDropDown.ContextNeeded, AddressOf ContextNeed
        AddHandler Me.pSelDropDown.SelectionChanged, AddressOf SelSelectionChanged

        SetSelectorContext(iVariable)

        ' Once a format is chosen through BExTechTextDisplay1 on this instance, pDisplayMode
        ' replaces the display format that SetSelectorContext took from SessionValues. Until then
        ' it is SEL_TPRESP_UNDEFINED and the stored format stays.
        If pDisplayMode <> SELTPresentation.SEL_TPRESP_UNDEFINED Then Me.pSelDropDown.SelectorContext.DisplayFormat = pDisplayMode

        Me.pnlAreaMiddle.Controls.Add(Me.pSelDropDown)

    End Sub

    ''' <summary>
    ''' Text box for calendar day and week variables. Its text is the trimmed LowInt of the
    ''' variable's values, and with several values the last one wins.
    ''' </summary>
    Private Sub RenderTextBox(ByVal iVariable As BExVariable)
        ptxtVariable = New System.Windows.Forms.TextBox
        With Me.ptxtVariable
            .Location = New System.Drawing.Point(pLocX + cLocDiffBetweenDescAndDD, pLocY)
            .Size = New System.Drawing.Size(257, cVariableDDHeight)
            .Tag = iVariable
        End With

        Dim lValue As BExValue
        For Each lValue In iVariable.VariableValues
            Me.ptxtVariable.Text = Trim(lValue.GetValue.LowInt)
        Next

        Me.pnlAreaMiddle.Controls.Add(Me.ptxtVariable)
    End Sub

    ''' <summary>
    ''' Saves the current values over the selected variant, or opens the save-as dialog when no
    ''' variant is selected. A failing check shows the messages and returns, and the Finally block
    ''' still re-enables the buttons.
    ''' </summary>
    Private Sub SaveVariant()
        Dim lResult As DialogResult
        Try
            ButtonsEnabled(False)
            SetVariableContainer()
            If Not pVariables.CheckVariables() Then
                DisplayErrors()

                Return
            End If
            ' Overwriting deletes the variant by key and saves it again under the same name. The
            ' container that comes back replaces pVariables, and the name is remembered so
            ' LoadVariants selects the new entry.
            If Not cmbVariantList.SelectedItem Is Nothing Then
                pVariables.DeleteVariant(CType(Me.cmbVariantList.SelectedItem, ComboBoxEntry).Key)
                pVariables = pVariables.SaveVariant(CType(Me.cmbVariantList.SelectedItem, ComboBoxEntry).ToString())
                SelectedVariant = CType(cmbVariantList.SelectedItem, ComboBoxEntry).ToString
                LoadVariants()
            Else

                Dim lSaveAsVariant As New BExSaveVariant(pVariables, Me)

                lResult = lSaveAsVariant.ShowDialog()

                If lResult = DialogResult.OK Then
                    pSelChanged = False
                    LoadVariants()
                End If
            End If
        Catch ex As BExApplication.BExConnectionLostException
            Me.DialogResult = DialogResult.Abort
            Me.Tag = ex
        Finally
            ButtonsEnabled(True)
        End Try
    End Sub

    ''' <summary>
    ''' Relies entirely on the Equals of the selection collection.
    ''' </summary>
    Private Function IsSelectionSame(ByVal selectionA As ISelFullSelectedValues, ByVal selectionB As ISelFullSelectedValues) As Boolean
        If (selectionA.Equals(selectionB)) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Baseline for change tracking: the latest values seen from the dropdown named by
    ''' pSenderTechNamePrev.
    ''' </summary>
    Private pSelectionPrev As ISelFullSelectedValues = New SelSelectedValues("dummy")
    ''' <summary>
    ''' Technical name of the dropdown whose values pSelectionPrev holds.
    ''' </summary>
    Private pSenderTechNamePrev As String = ""

    ''' <summary>
    ''' Enables Save once the user changes a dropdown of a loaded variant. A comparison is made only
    ''' against a stored baseline from the same dropdown, so the first event from any dropdown just
    ''' records its values. Example: dropdown A reports x, which is stored; A then reports x and y,
    ''' which differs, so pSelChanged becomes True, Save is enabled, and later events skip the check
    ''' until pSelChanged is cleared.
    ''' </summary>
    Private Sub SelSelectionChanged(ByVal iSender As Object)
        ' Code to fix 1711765, to enable the save variant icon when the user changed the selection. For this we have to find
        ' out whether the selected values changed, which is challenging as there is no common API for all the selectors
        Dim lSenderTechName As String = CType(CType(iSender, ISelSelector).SelectorContext.SelectionObject, ISelAttribute).TechName
        Try
            If SelectedVariant <> "" Then

                If Not pSelChanged Then

                    Dim lSelector As ISelSelector = CType(iSender, ISelSelector)
                    If Not pSelectionPrev Is Nothing Then
                        If lSenderTechName <> pSenderTechNamePrev Then
                            ' Switching to another dropdown discards the old baseline, so the
                            ' count test below skips the comparison.
                            pSelectionPrev = New SelSelectedValues("dummy")
                        End If
                    End If
                    If Not lSelector.Selections Is Nothing Then
                        Dim lSelections As ISelFullSelectedValues = lSelector.Selections
                        If pSelectionPrev.Count > 0 Then
                            If lSenderTechName = pSenderTechNamePrev Then
                                If Not IsSelectionSame(lSelections, pSelectionPrev) Then
                                    pSelChanged = True
                                    cmdSaveVariant.Enabled = True
                                Else
                                    pSelChanged = False
                                    cmdSaveVariant.Enabled = False
                                End If
                            End If
                        End If
                        Dim lValue As ISelFullSelectedValue

                        ' The baseline is a new collection holding the reported values, not the
                        ' dropdown's own collection.
                        pSelectionPrev = New SelSelectedValues("dummy")
                        For Each lValue In lSelections
                            pSelectionPrev.Add(lValue)
                        Next
                        pSenderTechNamePrev = lSenderTechName
                    End If
                End If
            End If
        Catch exp As Exception
            Trace.WriteLine("I got an exception ---- " & exp.StackTrace)
        End Try
        ' Runs for every event whatever the tracking did, including after an exception, so every
        ' dropdown's metadata is marked as not loaded.
        For Each lControl As Control In pnlAreaMiddle.Controls
            If TypeOf lControl Is SelUICtrlDDBox Then
                Dim lDropDown As SelUICtrlDDBox = CType(lControl, SelUICtrlDDBox)
                If lDropDown.SelectorContext Is Nothing = False Then
                    If lDropDown.SelectorContext.SelectionObject Is Nothing = False Then
                        CType(lDropDown.SelectorContext.SelectionObject, ISelAttribute).MetaDataLoaded = False
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Pushbutton roles and localized names for the variant buttons.
    ''' </summary>
    Private Sub SetAccessibleNames()
        cmdDeleteVariant.AccessibleRole = AccessibleRole.PushButton
        cmdSaveVariant.AccessibleRole = AccessibleRole.PushButton
        cmdSaveAs.AccessibleRole = AccessibleRole.PushButton
        cmdProperties.AccessibleRole = AccessibleRole.PushButton
        cmdPersonalize.AccessibleRole = AccessibleRole.PushButton

        cmdDeleteVariant.AccessibleName = BExVariableTexts.DeleteVariant
        cmdSaveVariant.AccessibleName = BExVariableTexts.SaveVariant
        cmdSaveAs.AccessibleName = BExVariableTexts.SaveAsNewVariant
        cmdProperties.AccessibleName = BExVariableTexts.Properties
        cmdPersonalize.AccessibleName = BExVariableTexts.PersonalizeVariables

    End Sub

    ''' <summary>
    ''' Builds the dropdown's selector context from the variable's type and parameter selection,
    ''' then copies every stored value into the dropdown's selection collection. Single variables
    ''' map ParamInterval to one hierarchy-style value, Intervals to one range, MultiInt to many
    ''' values and ranges with exclusion allowed, and anything else to many values. Hierarchy
    ''' variables also lose favourites, history, restrictions and settings and become editable.
    ''' </summary>
    Private Sub SetSelectorContext(ByVal iVariable As BExVariable)
        Dim lContext As SelContext
        Dim lID As String
        Dim lSelectedValues As ISelFullSelectedValues = pSelDropDown.Selections
        ' lID is always empty at this point.
        If lID Is Nothing Then lID = ""
        lContext = com.sap.bi.et.selector.api.SELContextFactory.GetDefaultContext(SELTCaller.SEL_TCALLER_VARIABLE, iVariable.ObjectName, lID)

        If iVariable.VarType = BExVariable.VariableType.Single Then
            If iVariable.ParameterSelection = BExVariable.VariableParameterSelection.ParamInterval Then
                lContext.SelectorType = SELTSelectorType.SEL_TYPE_HIERARCHY_SELECTION
                lContext.SelectionObject.ValueMultiplicity = SELTMultiplicity.SEL_TMULTIP_SINGLE
                lContext.SelectionObject.HierMultiplicity = SELTMultiplicity.SEL_TMULTIP_UNDEF
                lContext.SelectionObject.RangeMultiplicity = SELTMultiplicity.SEL_TMULTIP_UNDEF
            ElseIf iVariable.ParameterSelection = BExVariable.VariableParameterSelection.Intervals Then
                lContext.SelectorType = SELTSelectorType.SEL_TYPE_MULTIPLE_VALUES
                lContext.SelectionObject.ValueMultiplicity = SELTMultiplicity.SEL_TMULTIP_UNDEF
                lContext.SelectionObject.HierMultiplicity = SELTMultiplicity.SEL_TMULTIP_UNDEF
                lContext.SelectionObject.RangeMultiplicity = SELTMultiplicity.SEL_TMULTIP_SINGLE
            ElseIf iVariable.ParameterSelection = BExVariable.VariableParameterSelection.MultiInt Then
                lContext.SelectorType = SELTSelectorType.SEL_TYPE_MULTIPLE_VALUES
                lContext.SelectionObject.ValueMultiplicity = SELTMultiplicity.SEL_TMULTIP_MULTI
                lContext.SelectionObject.HierMultiplicity = SELTMultiplicity.SEL_TMULTIP_UNDEF
                lContext.SelectionObject.RangeMultiplicity = SELTMultiplicity.SEL_TMULTIP_MULTI
                CType(lContext.SelectionObject, ISelAttribute).AllowExcludeOption = True
            Else
                lContext.SelectorType = SELTSelectorType.SEL_TYPE_MULTIPLE_VALUES
                lContext.SelectionObject.ValueMultiplicity = SELTMultiplicity.SEL_TMULTIP_MULTI
                lContext.SelectionObject.HierMultiplicity = SELTMultiplicity.SEL_TMULTIP_UNDEF
                lContext.SelectionObject.RangeMultiplicity = SELTMultiplicity.SEL_TMULTIP_UNDEF
            End If

        ElseIf iVariable.VarType = BExVariable.VariableType.Node Then
            If iVariable.ParameterSelection = BExVariable.VariableParameterSelection.MultipleValues Then
                lContext.SelectionObject.HierMultiplicity = SELTMultiplicity.SEL_TMULTIP_MULTI
                lContext.SelectorType = SELTSelectorType.SEL_TYPE_MULTIPLE_VALUES
            ElseIf iVariable.ParameterSelection = BExVariable.VariableParameterSelection.ParamInterval Then
                lContext.SelectionObject.HierMultiplicity = SELTMultiplicity.SEL_TMULTIP_SINGLE
            End If
            lContext.SelectionObject.ValueMultiplicity = SELTMultiplicity.SEL_TMULTIP_UNDEF
            lContext.SelectionObject.RangeMultiplicity = SELTMultiplicity.SEL_TMULTIP_UNDEF
        ElseIf iVariable.VarType = BExVariable.VariableType.Hierarchy Then
            lContext.SelectorType = SELTSelectorType.SEL_TYPE_HIERARCHY_SELECTION
            lContext.ValueSource = New SelHierMetaData
            lContext.SelectionObject.ValueMultiplicity = SELTMultiplicity.SEL_TMULTIP_SINGLE
            lContext.SelectionObject.HierMultiplicity = SELTMultiplicity.SEL_TMULTIP_UNDEF
            lContext.SelectionObject.RangeMultiplicity = SELTMultiplicity.SEL_TMULTIP_UNDEF
            lContext.SelectionObject.AllowFavourites = False
            lContext.SelectionObject.AllowHistory = False
            lContext.SelectionObject.AllowRestrictions = False
            lContext.SelectionObject.AllowSettings = False

            Me.pSelDropDown.IsEditable = True

        End If

        ' The session handle ties the value help to the variable's handle, and values are read on
        ' demand.
        lContext.SelectionObject.SessionHandle = iVariable.Handle
        lContext.SelectionObject.ReadMode = SELTReadMode.SEL_READMODE_ON_DEMAND
        lContext.DisplayFormat = GetPresentationFormat(iVariable.name)

        Dim lValue As BExValue
        Dim lNewSelectedValue As ISelFullSelectedValue
        For Each lValue In iVariable.VariableValues
            ' Each stored value becomes one selected value. Internal keys go to both the plain and
            ' the NC fields, and external keys go to the Ext and ExtNC fields.
            ' SetVariableContainer later reads ExtNC back into the internal keys for every
            ' parameter selection except Intervals and MultiInt.
            lNewSelectedValue = lContext.Selections.CreateSelectedValue

            lNewSelectedValue.LowFlag = SELTLowHighFlag.SEL_TLHFLAG_HIGH
            lNewSelectedValue.ValueHighInt = lValue.GetValue.HighInt
            lNewSelectedValue.ValueLowInt = lValue.GetValue.LowInt
            lNewSelectedValue.ValueHighIntNC = lValue.GetValue.HighInt
            lNewSelectedValue.ValueLowIntNC = lValue.GetValue.LowInt

            lNewSelectedValue.ValueLowText = lValue.GetValue.VarLowText
            lNewSelectedValue.ValueHighText = lValue.GetValue.VarHighText
            lNewSelectedValue.ValueHighExt = lValue.GetValue.VarHighExt
            lNewSelectedValue.ValueLowExt = lValue.GetValue.VarLowExt

            If iVariable.ParameterSelection = BExVariable.VariableParameterSelection.Intervals _
                Or iVariable.ParameterSelection = BExVariable.VariableParameterSelection.MultiInt Then
                lNewSelectedValue.ValueHighExtNC = lValue.GetValue.VarHighExt
                lNewSelectedValue.ValueLowExtNC = lValue.GetValue.VarLowExt
            Else
                lNewSelectedValue.ValueHighExtNC = lValue.GetValue.VarHighExt
                lNewSelectedValue.ValueLowExtNC = lValue.GetValue.VarLowExt
            End If
            ' Node values carry HighInt as the node object name and the hierarchy name from the
            ' last ContextNeed call.
            If iVariable.VarType = BExVariable.VariableType.Node Then
                lNewSelectedValue.NodeIObjName = lValue.GetValue.HighInt
                lNewSelectedValue.HierName = pActiveHierName
                lNewSelectedValue.HierNameFlag = SELTLowHighFlag.SEL_TLHFLAG_HIGH
            End If
            lNewSelectedValue.InfoObjectName = iVariable.ObjectName
            lNewSelectedValue.ValueSign = lValue.GetValue.Sign
            lNewSelectedValue.ValueOperator = lValue.GetValue.Operator
            ' Only the between operator "BT" marks the high value as set.
            If lNewSelectedValue.ValueOperator.Equals("BT") Then
                lNewSelectedValue.HighFlag = SELTLowHighFlag.SEL_TLHFLAG_HIGH
            End If
            lSelectedValues.Add(lNewSelectedValue)
        Next

        ' The context is installed before the selections, which are the dropdown's own collection
        ' filled above, and then the metadata is marked as not loaded.
        pSelDropDown.SelectorContext = lContext
        pSelDropDown.Selections = lSelectedValues
        CType(pSelDropDown.SelectorContext.SelectionObject, ISelAttribute).MetaDataLoaded = False
    End Sub

    ''' <summary>
    ''' Runs again after every button state change, from both ButtonsEnabled and EnableDisablePics.
    ''' </summary>
    Private Sub SetToolTip()
        Me.ttpVariableScreen.SetToolTip(Me.cmdDeleteVariant, BExVariableTexts.DeleteVariant)
        Me.ttpVariableScreen.SetToolTip(Me.cmdSaveVariant, BExVariableTexts.SaveVariant)
        Me.ttpVariableScreen.SetToolTip(Me.cmdSaveAs, BExVariableTexts.SaveAsNewVariant)
        Me.ttpVariableScreen.SetToolTip(Me.cmdProperties, BExVariableTexts.Properties)
        Me.ttpVariableScreen.SetToolTip(Me.cmdPersonalize, BExVariableTexts.PersonalizeVariables)
        Me.ttpVariableScreen.SetToolTip(Me.BExTechTextDisplay1, BExVariableTexts.DisplayKeyText)

    End Sub

    ''' <summary>
    ''' Loads the selected variant's values from the server and rebuilds the rows with personalized
    ''' variables shown. The variant name is remembered again in Finally, even after a lost
    ''' connection.
    ''' </summary>
    Private Sub SetValuesFromVariant()
        ' Removing the chosen entry (DeleteVariant) leaves no item selected, and so no variant to load.
        If cmbVariantList.SelectedItem Is Nothing Then Return
        Try
            ButtonsEnabled(False)
            ' While the rebuild runs, SelectedVariant is empty, so SelSelectionChanged does no
            ' tracking during that time.
            pSelectedVariant = ""
            If cmbVariantList.SelectedItem.ToString() <> "" Then
                Dim lVariantHandle As String = CType(cmbVariantList.SelectedItem, ComboBoxEntry).Key
                If lVariantHandle <> "" Then
                    pVariables = pVariables.SetVariant(lVariantHandle)
                    ' Personalized variables are drawn from now on, also in later rebuilds,
                    ' because the flag is set on the application.
                    pVariables.Application.ShowPersVariable = True
                    BuildScreenControls(True)
                End If
            End If
        Catch ex As BExApplication.BExConnectionLostException
            Me.DialogResult = DialogResult.Abort
            Me.Tag = ex
        Finally
            ButtonsEnabled(True)
            If cmbVariantList.SelectedItem.ToString() <> "" Then
                pSelectedVariant = CType(Me.cmbVariantList.SelectedItem, ComboBoxEntry).ToString
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Copies every row's current value back into its variable, the reverse of SetSelectorContext.
    ''' It also stores each dropdown's display format in SessionValues under its presentation key,
    ''' replacing any older entry. Each variable's values are cleared first, so the controls replace
    ''' them completely, and labels and group boxes in the panel are skipped.
    ''' </summary>
    Private Sub SetVariableContainer()
        Dim lControl As Control

        Dim lSelUICtrlDDBox As SelUICtrlDDBox
        Dim lValue As ISelFullSelectedValue
        Dim lTextBox As System.Windows.Forms.TextBox
        Dim lSelectedValues As ISelFullSelectedValues
        Dim lValueContainer As BExValues.VariableValue
        Dim lVariable As BExVariable
        For Each lControl In Me.pnlAreaMiddle.Controls
            If (TypeOf lControl Is SelUICtrlDDBox) Then
                lSelUICtrlDDBox = CType(lControl, SelUICtrlDDBox)
                lVariable = CType(lSelUICtrlDDBox.Tag, BExVariable)
                lVariable.VariableValues.RemoveAll()
                Dim lSessKey As String = GetPresentationKey(lVariable.name)
                If SessionValues.ContainsKey(lSessKey) Then SessionValues.Remove(lSessKey)
                SessionValues.Add(lSessKey, lSelUICtrlDDBox.SelectorContext.DisplayFormat)

                ' Each selection becomes one value. For Intervals and MultiInt the internal keys
                ' come from the NC fields; for all others the external NC values overwrite the
                ' internal keys. Node variables take HighInt from the node object name.
                If Not (lSelUICtrlDDBox.Selections Is Nothing) AndAlso lSelUICtrlDDBox.Selections.Count > 0 Then
                    lSelectedValues = lSelUICtrlDDBox.Selections
                    For Each lValue In lSelectedValues
                        lValueContainer = New BExValues.VariableValue
                        lValueContainer.HighInt = lValue.ValueHighIntNC
                        lValueContainer.LowInt = lValue.ValueLowIntNC
                        lValueContainer.VarLowText = lValue.ValueLowText
                        lValueContainer.VarHighText = lValue.ValueHighText
                        lValueContainer.Operator = lValue.ValueOperator
                        If lVariable.ParameterSelection = BExVariable.VariableParameterSelection.Intervals _
                        Or lVariable.ParameterSelection = BExVariable.VariableParameterSelection.MultiInt Then

                            lValueContainer.VarHighExt = lValue.ValueHighExtNC
                            lValueContainer.VarLowExt = lValue.ValueLowExtNC
                        Else
                            lValueContainer.HighInt = lValue.ValueHighExtNC
                            lValueContainer.LowInt = lValue.ValueLowExtNC
                            lValueContainer.VarHighExt = lValue.ValueHighExtNC
                            lValueContainer.VarLowExt = lValue.ValueLowExtNC
                        End If

                        lValueContainer.Sign = lValue.ValueSign
                        lValueContainer.VarID = lVariable.name
                        lValueContainer.VarHandle = lVariable.Handle
                        If lVariable.VarType = BExVariable.VariableType.Node Then
                            lValueContainer.HighInt = lValue.NodeIObjName
                        End If
                        lVariable.VariableValues.SetValue(lValueContainer)

                    Next

                Else
                    lValueContainer = New BExValues.VariableValue
                    lValueContainer.HighInt = ""
                    lValueContainer.LowInt = ""
                    lValueContainer.Operator = "EQ"
                    lValueContainer.VarHighExt = ""
                    lValueContainer.VarLowExt = ""
                    lValueContainer.Sign = "I"
                    lValueContainer.VarID = lVariable.name
                    lValueContainer.VarHandle = lVariable.Handle
                    lValueContainer.HighInt = ""
                    lVariable.VariableValues.SetValue(lValueContainer)
                End If
            ElseIf (TypeOf lControl Is System.Windows.Forms.TextBox) Then

                ' A text box yields a single value whose internal and external low values are both
                ' the typed text.
                lTextBox = CType(lControl, System.Windows.Forms.TextBox)
                lVariable = CType(lTextBox.Tag, BExVariable)
                lVariable.VariableValues.RemoveAll()
                lValueContainer = New BExValues.VariableValue
                lValueContainer.VarID = lVariable.name
                lValueContainer.VarHandle = lVariable.Handle
                lValueContainer.LowInt = lTextBox.Text
                lValueContainer.VarLowExt = lTextBox.Text

                lVariable.VariableValues.SetValue(lValueContainer)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Opens the help topic with the system's default handler; a failure is only traced.
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Try
            Dim lURL As String = BExURLServices.GetDocuUrl(BExURLServices.BExTopic.Help)
            System.Diagnostics.Process.Start(lURL)
        Catch ex As Exception
            Trace.WriteLine("Failed in invoking the help")

        End Try
    End Sub

    Private Sub cmdSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSaveAs.Click
        SaveAsVariant()
    End Sub

    Private Sub cmdPersonalize_Click(ByVal iSender As System.Object, ByVal iEventArgs As System.EventArgs) Handles cmdPersonalize.Click
        PersonalizeVariables()
    End Sub

    Private Sub cmdProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdProperties.Click
        InvokeProperties()
    End Sub

    Private Sub pcbPersonalized_Click(ByVal iSender As System.Object, ByVal iEventArgs As System.EventArgs) Handles pcbPersonalized.Click
        PersonalizeVariables()
    End Sub

    Private Sub pcbProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pcbProperties.Click
        InvokeProperties()
    End Sub

    Private Sub pcbSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pcbSaveAs.Click
        SaveAsVariant()
    End Sub

    ''' <summary>
    ''' Runs the check first, which rebuilds the rows, then collects each current row's selections
    ''' into a table keyed by its variable. Dropdowns contribute their selection collection, and
    ''' text boxes one value holding their text. BExVarPersonalize opens only when the server sent
    ''' no messages, and OK there rebuilds the rows and variants. Hashtable.Add throws when a
    ''' variable key appears twice, and that lands in the catch, which aborts.
    ''' </summary>
    Private Sub PersonalizeVariables()
        Try
            CheckVariables()

        Catch ex As BExApplication.BExConnectionLostException

            Me.Tag = ex
            Me.DialogResult = DialogResult.Abort
        End Try

        ' Also reached after a lost connection; in that case the Messages count alone decides
        ' whether to go on.
        If VariableContainer.Messages.Count <= 0 Then

            'OK. No errors on the server
            Try
                Dim lVariableList As New Hashtable
                Dim lControl As Control
                Dim lVariableSelections As BExVarPersonalize.VariableSelections
                Dim lSelUICtrlDDBox As SelUICtrlDDBox
                Dim lSelectedValue As ISelFullSelectedValue
                Dim lSelections As ISelFullSelectedValues
                For Each lControl In Me.pnlAreaMiddle.Controls
                    If (TypeOf lControl Is SelUICtrlDDBox) Then
                        lSelUICtrlDDBox = CType(lControl, SelUICtrlDDBox)
                        Dim lVariable As BExVariable = CType(lSelUICtrlDDBox.Tag, BExVariable)
                        lSelections = lSelUICtrlDDBox.Selections

                        lVariableSelections = New BExVarPersonalize.VariableSelections
                        lVariableSelections.Variable = lVariable
                        lVariableSelections.Selections = lSelections
                        lVariableList.Add(lVariable, lVariableSelections)

                    ElseIf (TypeOf lControl Is System.Windows.Forms.TextBox) Then
                        Dim lTextBox As System.Windows.Forms.TextBox
                        lTextBox = CType(lControl, System.Windows.Forms.TextBox)

                        Dim lVariable As BExVariable = CType(lTextBox.Tag, BExVariable)
                        lSelections = New SelSelectedValues("dummy")

                        lSelectedValue = New SelSelectedValue

                        lSelectedValue.ValueLowText = lTextBox.Text
                        lSelectedValue.ValueLowInt = lTextBox.Text

                        lSelections.Add(lSelectedValue)

                        lVariableSelections = New BExVarPersonalize.VariableSelections
                        lVariableSelections.Variable = lVariable
                        lVariableSelections.Selections = lSelections
                        lVariableList.Add(lVariable, lVariableSelections)

                    End If
                Next

                Dim lPerso As BExVarPersonalize

                lPerso = New BExVarPersonalize(pVariables, lVariableList, Me)
                If lPerso.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    BuildScreenControls(True)
                    LoadVariants()

                End If

            Catch exp As Exception
                Me.DialogResult = DialogResult.Abort
                Me.Tag = exp
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Edits the selected variant through BExSaveVariant using its name and handle, and reloads
    ''' the list on OK. Any server message stops it before the dialog opens.
    ''' </summary>
    Private Sub InvokeProperties()
        If Not cmbVariantList.SelectedItem Is Nothing Then
            Try
                ButtonsEnabled(False)
                SetVariableContainer()
                Dim lVariantName, lVariantID As String
                pVariables.CheckVariables()
                If pVariables.Messages.Count > 0 Then
                    DisplayErrors()
                    ' Returning inside the Try still runs Finally, so the buttons are enabled
                    ' again.
                    Return
                End If

                Dim lResult As DialogResult
                lVariantName = CType(cmbVariantList.SelectedItem, ComboBoxEntry).ToString

                lVariantID = CType(cmbVariantList.SelectedItem, ComboBoxEntry).Key

                'Here we are sending new value for Title
                Dim lSaveAsVariant As New BExSaveVariant(pVariables, Me, lVariantName, lVariantID)

                lResult = lSaveAsVariant.ShowDialog()
                If lResult = DialogResult.OK Then LoadVariants()
            Catch ex As BExApplication.BExConnectionLostException
                Me.DialogResult = DialogResult.Abort
                Me.Tag = ex
            Finally
                ButtonsEnabled(True)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Checks the values and opens the save-as dialog for a new variant. Server messages from the
    ''' check, or messages present when a client-side exception occurs, are shown and clear
    ''' pSelChanged, and OK reloads the variant list.
    ''' </summary>
    Private Sub SaveAsVariant()
        Dim lResult As DialogResult
        Try
            ButtonsEnabled(False)
            SetVariableContainer()
            Try
                pVariables.CheckVariables()
                If pVariables.Messages.Count > 0 Then
                    pSelChanged = False
                    DisplayErrors()
                    Return
                End If
                Dim lSaveAsVariant As New BExSaveVariant(pVariables, Me)
                lResult = lSaveAsVariant.ShowDialog()

                If lResult = DialogResult.OK Then
                    pSelChanged = False
                    LoadVariants()
                End If
            Catch ex As BExApplication.BExConnectionLostException
                Me.DialogResult = DialogResult.Abort
                Me.Tag = ex
            Catch ex As BExApplication.BExClientSideException
                'These lines reset the status to default after selecting save as variant and cancelling immediately
                Trace.WriteLine("BExVarScreen.SaveAsVariant: " & ex.Message)
                If pVariables.Messages.Count > 0 Then
                    pSelChanged = False
                    DisplayErrors()

                End If
            End Try
        Finally
            ButtonsEnabled(True)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the chosen key/text mode to every dropdown and keeps the resulting format in
    ''' pDisplayMode, taken from the last dropdown, so that RenderDropdown uses it for rows built
    ''' later. With no dropdowns, pDisplayMode is left unchanged.
    ''' </summary>
    Private Sub BExTechTextDisplay1_DisplayModeChanged(ByVal iMode As BExTechTextDisplay.DisplayMode) Handles BExTechTextDisplay1.DisplayModeChanged
        For Each lControl As Control In pnlAreaMiddle.Controls
            If TypeOf lControl Is SelUICtrlDDBox Then
                Dim lDropDown As SelUICtrlDDBox = CType(lControl, SelUICtrlDDBox)
                Select Case iMode
                    Case BExTechTextDisplay.DisplayMode.Key
                        lDropDown.ChangeDisplayFormat(SELTPresentation.SEL_TPRESP_KEY)
                    Case BExTechTextDisplay.DisplayMode.Text
                        lDropDown.ChangeDisplayFormat(SELTPresentation.SEL_TPRESP_TEXT)
                    Case BExTechTextDisplay.DisplayMode.KeyText
                        lDropDown.ChangeDisplayFormat(SELTPresentation.SEL_TPRESP_KEY_TEXT)
                    Case BExTechTextDisplay.DisplayMode.TextKey
                        lDropDown.ChangeDisplayFormat(SELTPresentation.SEL_TPRESP_TEXT_KEY)
                End Select
                pDisplayMode = lDropDown.SelectorContext.DisplayFormat
            End If
        Next
    End Sub

End Class
