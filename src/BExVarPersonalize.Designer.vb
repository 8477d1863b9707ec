Partial Class BExVarPersonalize
    Inherits System.Windows.Forms.Form

    ' Dispose resources.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents lblPersonalize As System.Windows.Forms.Label
    Friend WithEvents lblAvailableVariables As System.Windows.Forms.Label
    Friend WithEvents ltvAvailableVariables As System.Windows.Forms.ListView
    Friend WithEvents clhAvailVarDesc As System.Windows.Forms.ColumnHeader
    Friend WithEvents clhAvailSelections As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmdModifySelections As System.Windows.Forms.Button
    Friend WithEvents lblPersonalizedVariables As System.Windows.Forms.Label
    Friend WithEvents cmdMoveLeft As System.Windows.Forms.Button
    Friend WithEvents cmdMoveRight As System.Windows.Forms.Button
    Friend WithEvents ltvPersonalizedVariables As System.Windows.Forms.ListView
    Friend WithEvents clhPersVarDesc As System.Windows.Forms.ColumnHeader
    Friend WithEvents clhPersSelections As System.Windows.Forms.ColumnHeader
    Friend WithEvents pnlLeft As System.Windows.Forms.Panel
    Friend WithEvents pnlRight As System.Windows.Forms.Panel
    Friend WithEvents pcbMoveRight As System.Windows.Forms.PictureBox
    Friend WithEvents pcbMoveLeft As System.Windows.Forms.PictureBox

#Region " Required by the Windows Form Designer "
    Private components As System.ComponentModel.IContainer
    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents ttpPersonalizeVariables As System.Windows.Forms.ToolTip
    Friend WithEvents chkShowInVarScreen As System.Windows.Forms.CheckBox
    Friend WithEvents BExTechTextDisplay1 As BExTechTextDisplay
    Friend WithEvents txtValue As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(BExVarPersonalize))
        Me.lblPersonalize = New System.Windows.Forms.Label()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.ttpPersonalizeVariables = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkShowInVarScreen = New System.Windows.Forms.CheckBox()
        Me.BExTechTextDisplay1 = New BExTechTextDisplay()
        Me.txtValue = New System.Windows.Forms.TextBox()
        Me.pnlLeft = New System.Windows.Forms.Panel()
        Me.lblAvailableVariables = New System.Windows.Forms.Label()
        Me.ltvAvailableVariables = New System.Windows.Forms.ListView()
        Me.clhAvailVarDesc = New System.Windows.Forms.ColumnHeader()
        Me.clhAvailSelections = New System.Windows.Forms.ColumnHeader()
        Me.pnlRight = New System.Windows.Forms.Panel()
        Me.pcbMoveLeft = New System.Windows.Forms.PictureBox()
        Me.pcbMoveRight = New System.Windows.Forms.PictureBox()
        Me.cmdModifySelections = New System.Windows.Forms.Button()
        Me.lblPersonalizedVariables = New System.Windows.Forms.Label()
        Me.cmdMoveLeft = New System.Windows.Forms.Button()
        Me.cmdMoveRight = New System.Windows.Forms.Button()
        Me.ltvPersonalizedVariables = New System.Windows.Forms.ListView()
        Me.clhPersVarDesc = New System.Windows.Forms.ColumnHeader()
        Me.clhPersSelections = New System.Windows.Forms.ColumnHeader()
        Me.pnlLeft.SuspendLayout()
        Me.pnlRight.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblPersonalize
        '
        Me.lblPersonalize.Location = New System.Drawing.Point(8, 8)
        Me.lblPersonalize.Name = "lblPersonalize"
        Me.lblPersonalize.Size = New System.Drawing.Size(408, 32)
        Me.lblPersonalize.TabIndex = 0
        Me.lblPersonalize.Text = "You can personalize single variables with a specific selection. Personalized vari" & _
        "ables do not appear on any variable screens anymore."
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdHelp.Location = New System.Drawing.Point(408, 288)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(80, 22)
        Me.cmdHelp.TabIndex = 10
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.Visible = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(408, 288)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(80, 22)
        Me.cmdCancel.TabIndex = 9
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOk.Location = New System.Drawing.Point(320, 288)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(80, 22)
        Me.cmdOk.TabIndex = 8
        Me.cmdOk.Text = "Ok"
        '
        'chkShowInVarScreen
        '
        Me.chkShowInVarScreen.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.chkShowInVarScreen.Location = New System.Drawing.Point(8, 256)
        Me.chkShowInVarScreen.Name = "chkShowInVarScreen"
        Me.chkShowInVarScreen.Size = New System.Drawing.Size(208, 32)
        Me.chkShowInVarScreen.TabIndex = 38
        Me.chkShowInVarScreen.Text = "Show personalized variables in the variable screen"
        '
        'BExTechTextDisplay1
        '
        Me.BExTechTextDisplay1.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.BExTechTextDisplay1.Location = New System.Drawing.Point(440, 8)
        Me.BExTechTextDisplay1.Name = "BExTechTextDisplay1"
        Me.BExTechTextDisplay1.Size = New System.Drawing.Size(48, 32)
        Me.BExTechTextDisplay1.TabIndex = 39
        '
        'txtValue
        '
        Me.txtValue.Location = New System.Drawing.Point(72, 296)
        Me.txtValue.Name = "txtValue"
        Me.txtValue.Size = New System.Drawing.Size(32, 20)
        Me.txtValue.TabIndex = 40
        Me.txtValue.Text = ""
        Me.txtValue.Visible = False
        '
        'pnlLeft
        '
        Me.pnlLeft.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.pnlLeft.Controls.Add(Me.lblAvailableVariables)
        Me.pnlLeft.Controls.Add(Me.ltvAvailableVariables)
        Me.pnlLeft.Location = New System.Drawing.Point(8, 48)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(216, 208)
        Me.pnlLeft.TabIndex = 41
        '
        'lblAvailableVariables
        '
        Me.lblAvailableVariables.Location = New System.Drawing.Point(9, 8)
        Me.lblAvailableVariables.Name = "lblAvailableVariables"
        Me.lblAvailableVariables.Size = New System.Drawing.Size(128, 16)
        Me.lblAvailableVariables.TabIndex = 7
        Me.lblAvailableVariables.Text = "Available variables"
        '
        'ltvAvailableVariables
        '
        Me.ltvAvailableVariables.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ltvAvailableVariables.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.clhAvailVarDesc, Me.clhAvailSelections})
        Me.ltvAvailableVariables.FullRowSelect = True
        Me.ltvAvailableVariables.GridLines = True
        Me.ltvAvailableVariables.Location = New System.Drawing.Point(0, 32)
        Me.ltvAvailableVariables.Name = "ltvAvailableVariables"
        Me.ltvAvailableVariables.Size = New System.Drawing.Size(212, 168)
        Me.ltvAvailableVariables.TabIndex = 6
        Me.ltvAvailableVariables.View = System.Windows.Forms.View.Details
        '
        'clhAvailVarDesc
        '
        Me.clhAvailVarDesc.Text = "Description"
        Me.clhAvailVarDesc.Width = 70
        '
        'clhAvailSelections
        '
        Me.clhAvailSelections.Text = "Selections"
        Me.clhAvailSelections.Width = 136
        '
        'pnlRight
        '
        Me.pnlRight.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.pnlRight.Controls.Add(Me.pcbMoveLeft)
        Me.pnlRight.Controls.Add(Me.pcbMoveRight)
        Me.pnlRight.Controls.Add(Me.cmdModifySelections)
        Me.pnlRight.Controls.Add(Me.lblPersonalizedVariables)
        Me.pnlRight.Controls.Add(Me.cmdMoveLeft)
        Me.pnlRight.Controls.Add(Me.cmdMoveRight)
        Me.pnlRight.Controls.Add(Me.ltvPersonalizedVariables)
        Me.pnlRight.Location = New System.Drawing.Point(224, 48)
        Me.pnlRight.Name = "pnlRight"
        Me.pnlRight.Size = New System.Drawing.Size(272, 232)
        Me.pnlRight.TabIndex = 42
        '
        'pcbMoveLeft
        '
        Me.pcbMoveLeft.Location = New System.Drawing.Point(16, 120)
        Me.pcbMoveLeft.Name = "pcbMoveLeft"
        Me.pcbMoveLeft.Size = New System.Drawing.Size(16, 16)
        Me.pcbMoveLeft.TabIndex = 14
        Me.pcbMoveLeft.TabStop = False
        '
        'pcbMoveRight
        '
        Me.pcbMoveRight.Location = New System.Drawing.Point(16, 72)
        Me.pcbMoveRight.Name = "pcbMoveRight"
        Me.pcbMoveRight.Size = New System.Drawing.Size(16, 16)
        Me.pcbMoveRight.TabIndex = 13
        Me.pcbMoveRight.TabStop = False
        '
        'cmdModifySelections
        '
        Me.cmdModifySelections.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdModifySelections.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdModifySelections.Location = New System.Drawing.Point(45, 205)
        Me.cmdModifySelections.Name = "cmdModifySelections"
        Me.cmdModifySelections.Size = New System.Drawing.Size(128, 22)
        Me.cmdModifySelections.TabIndex = 12
        Me.cmdModifySelections.Text = "Modify selections ..."
        '
        'lblPersonalizedVariables
        '
        Me.lblPersonalizedVariables.Location = New System.Drawing.Point(49, 5)
        Me.lblPersonalizedVariables.Name = "lblPersonalizedVariables"
        Me.lblPersonalizedVariables.Size = New System.Drawing.Size(128, 16)
        Me.lblPersonalizedVariables.TabIndex = 11
        Me.lblPersonalizedVariables.Text = "Personalized variables"
        '
        'cmdMoveLeft
        '
        Me.cmdMoveLeft.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cmdMoveLeft.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdMoveLeft.Location = New System.Drawing.Point(14, 117)
        Me.cmdMoveLeft.Name = "cmdMoveLeft"
        Me.cmdMoveLeft.Size = New System.Drawing.Size(21, 21)
        Me.cmdMoveLeft.TabIndex = 10
        '
        'cmdMoveRight
        '
        Me.cmdMoveRight.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cmdMoveRight.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdMoveRight.Location = New System.Drawing.Point(14, 69)
        Me.cmdMoveRight.Name = "cmdMoveRight"
        Me.cmdMoveRight.Size = New System.Drawing.Size(21, 21)
        Me.cmdMoveRight.TabIndex = 9
        '
        'ltvPersonalizedVariables
        '
        Me.ltvPersonalizedVariables.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ltvPersonalizedVariables.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.clhPersVarDesc, Me.clhPersSelections})
        Me.ltvPersonalizedVariables.FullRowSelect = True
        Me.ltvPersonalizedVariables.GridLines = True
        Me.ltvPersonalizedVariables.Location = New System.Drawing.Point(48, 29)
        Me.ltvPersonalizedVariables.MultiSelect = False
        Me.ltvPersonalizedVariables.Name = "ltvPersonalizedVariables"
        Me.ltvPersonalizedVariables.Size = New System.Drawing.Size(216, 168)
        Me.ltvPersonalizedVariables.TabIndex = 8
        Me.ltvPersonalizedVariables.View = System.Windows.Forms.View.Details
        '
        'clhPersVarDesc
        '
        Me.clhPersVarDesc.Text = "Description"
        Me.clhPersVarDesc.Width = 74
        '
        'clhPersSelections
        '
        Me.clhPersSelections.Text = "Selections"
        Me.clhPersSelections.Width = 134
        '
        'BExVarPersonalize
        '
        Me.AcceptButton = Me.cmdOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(500, 329)
        Me.Controls.Add(Me.txtValue)
        Me.Controls.Add(Me.BExTechTextDisplay1)
        Me.Controls.Add(Me.chkShowInVarScreen)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.lblPersonalize)
        Me.Controls.Add(Me.pnlLeft)
        Me.Controls.Add(Me.pnlRight)
        Me.Controls.Add(Me.cmdHelp)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(506, 354)
        Me.Name = "BExVarPersonalize"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Personalize variables"
        Me.pnlLeft.ResumeLayout(False)
        Me.pnlRight.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
