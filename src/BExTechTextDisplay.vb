Option Strict On

''' <summary>
''' A drop-down toolbar button whose menu offers four mutually exclusive display modes. Every
''' selection is reported through DisplayModeChanged.
''' </summary>
Public Class BExTechTextDisplay

    ''' <summary>
    ''' InitDisplayMenu uses tlbTechName and tblTechButton, which exist only after
    ''' InitializeComponent, so these two calls must keep their order.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        InitDisplayMenu()
    End Sub

    ' keeps track of display modes
    Friend Enum DisplayMode
        ''' <summary>
        ''' Text is value 0, so an unassigned DisplayMode means description only.
        ''' </summary>
        Text
        Key
        TextKey
        KeyText
    End Enum

    Private WithEvents tbiDescription As New MenuItem
    Private WithEvents tbiTechnicalName As New MenuItem
    Private WithEvents tbiDescTechName As New MenuItem
    Private WithEvents tbiTechNameDesc As New MenuItem

    Private WithEvents ctxDisplayMenu As ContextMenu

    ''' <summary>
    ''' Raised on every selection and by SetDefaultMode, even when that mode was already active.
    ''' </summary>
    Friend Event DisplayModeChanged(ByVal iMode As DisplayMode)

    'handles changes of the display modus
    Private Sub ChangeDisplayMode(ByVal iNewMode As DisplayMode)

        'change all items to unchecked
        Me.tbiDescription.Checked = False
        Me.tbiDescTechName.Checked = False
        Me.tbiTechNameDesc.Checked = False
        Me.tbiTechnicalName.Checked = False
        'set the right one checked
        Me.GetDisplayModeButton(iNewMode).Checked = True

        'raise Event to have correct display texts
        RaiseEvent DisplayModeChanged(iNewMode)

    End Sub


    ''' <summary>
    ''' Each mode maps to exactly one menu item. A value outside the four members returns
    ''' Nothing, and ChangeDisplayMode then fails on Checked before raising the event.
    ''' </summary>
    Private Function GetDisplayModeButton(ByVal iMode As DisplayMode) As MenuItem
        Select Case iMode
            Case DisplayMode.Key
                Return Me.tbiTechnicalName
            Case DisplayMode.KeyText
                Return Me.tbiTechNameDesc
            Case DisplayMode.Text
                Return Me.tbiDescription
            Case DisplayMode.TextKey
                Return Me.tbiDescTechName
        End Select

        Return Nothing

    End Function

    Private Sub InitDisplayMenu()
        Me.tbiDescription.Text = BExVariableTexts.Text
        Me.tbiTechnicalName.Text = BExVariableTexts.Key
        Me.tbiDescTechName.Text = BExVariableTexts.TextAndKey
        Me.tbiTechNameDesc.Text = BExVariableTexts.KeyAndText

        ' The menu shows the items in this array order (Text, Key, Text [Key], Key [Text]),
        ' not in the order of the DisplayMode enum.
        Me.ctxDisplayMenu = New ContextMenu(New MenuItem() {Me.tbiDescription, Me.tbiTechnicalName, _
            Me.tbiDescTechName, Me.tbiTechNameDesc})

        Me.tblTechButton.DropDownMenu = Me.ctxDisplayMenu

        'set the list of images
        Me.tlbTechName.ImageList = com.sap.bi.et.common.BExSharedImageList.SmallImageList

        'set the first image
        Me.tblTechButton.ImageIndex = 30

    End Sub

    'sets default mode
    Friend Sub SetDefaultMode(ByVal iMode As DisplayMode)

        'set and raise Event
        ChangeDisplayMode(iMode)

    End Sub

    ' changes the Modi according to chosen item
    Private Sub tbiDescription_Click(ByVal iSender As System.Object, ByVal iEventArgs As System.EventArgs) Handles tbiDescription.Click

        'click appropriate button
        ChangeDisplayMode(DisplayMode.Text)

    End Sub

    Private Sub tbiDescTechName_Click(ByVal iSender As System.Object, ByVal iEventArgs As System.EventArgs) Handles tbiDescTechName.Click

        'click appropriate button
        ChangeDisplayMode(DisplayMode.TextKey)

    End Sub

    Private Sub tbiTechnicalName_Click(ByVal iSender As System.Object, ByVal iEventArgs As System.EventArgs) Handles tbiTechnicalName.Click

        'click appropriate button
        ChangeDisplayMode(DisplayMode.Key)

    End Sub

    Private Sub tbiTechNameDesc_Click(ByVal iSender As System.Object, ByVal iEventArgs As System.EventArgs) Handles tbiTechNameDesc.Click

        'click appropriate button
        ChangeDisplayMode(DisplayMode.KeyText)

    End Sub
    ''' <summary>
    ''' A click on the button face rather than the arrow always resets to Text mode, whatever
    ''' was selected before.
    ''' </summary>
    Private Sub tlbTechName_ButtonClick( _
        ByVal iSender As System.Object, _
        ByVal iEventArgs As ToolBarButtonClickEventArgs) Handles tlbTechName.ButtonClick
        'click appropriate button
        ChangeDisplayMode(DisplayMode.Text)
    End Sub

End Class
