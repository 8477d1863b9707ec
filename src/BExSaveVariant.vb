Option Explicit On 

Imports com.sap.bi.et.analyzer.api
Imports com.sap.bi.et.analyzer.api.variables

''' <summary>
''' Summary description for BExSaveVariant
''' </summary>
''' Section based comments are generated using sandcastle, do not remove/modify the tags
''' <group>BEx Variable Screen</group> 
Partial Public Class BExSaveVariant

    Private pVariables As BExVariables
    Private pVarScreen As BExVarScreen
    ' Key of the variant opened through its properties; saving under the new name replaces it.
    Private pVariantKey As String
    Private Class ComboBoxEntry
        Private pKey, pText As String
        Public ReadOnly Property Key() As String
            Get
                Return pKey
            End Get
        End Property

        Public Sub New(ByVal iKey As String, ByVal iText As String)
            pKey = iKey
            pText = iText
        End Sub
        Public Overrides Function ToString() As String
            Return pText
        End Function
    End Class

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    Private Sub BExSaveVariant_Load(ByVal iSender As System.Object, ByVal iEventArgs As System.EventArgs) Handles MyBase.Load
        LoadVariants()

        ' Overwriting needs an existing variant to pick, so the option stays off when none were
        ' loaded, including when loading stopped on a lost connection.
        If cbxVariants.Items.Count = 0 Then
            rdbOverwrite.Enabled = False
        End If
    End Sub

    Private Sub cbxVariants_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxVariants.SelectedIndexChanged
        CheckOKButtonEnabling()
    End Sub

    Private Sub CheckOKButtonEnabling()
        If rdbOverwrite.Checked Then
            ' The combo box is a DropDownList, so its Text stays empty until an item is selected.
            cmdOk.Enabled = cbxVariants.Text.Length > 0
        Else
            cmdOk.Enabled = txtVariantName.Text.Length > 0
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal iSender As Object, ByVal iEventArgs As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdOk_Click(ByVal iSender As Object, ByVal iEventArgs As EventArgs) Handles cmdOk.Click
        Dim lVariantText, lVarKey As String

        ' If the name is blank or whitespace only, lVariantText stays Nothing, which compares
        ' equal to "", so nothing is saved and the dialog stays open.
        If rdbNew.Checked Then
            If Not (Trim(txtVariantName.Text) = "") Then
                lVariantText = txtVariantName.Text
                If pVariantKey <> "" Then pVariables.DeleteVariant(pVariantKey)
            End If
        End If
        If rdbOverwrite.Checked Then
            ' ToString gives the existing variant's display text, so the overwrite saves under the
            ' same name.
            lVariantText = CType(cbxVariants.SelectedItem, ComboBoxEntry).ToString()
            lVarKey = CType(cbxVariants.SelectedItem, ComboBoxEntry).Key
            ' The old variant is deleted by its key before saving, so the saved one takes its
            ' name.
            pVariables.DeleteVariant(lVarKey)
        End If

        If lVariantText <> "" Then
            Try
                ' SaveVariant returns a container, which replaces the one held here and is then
                ' handed to the screen.
                pVariables = pVariables.SaveVariant(lVariantText)
            Catch iError As BExApplication.BExConnectionLostException
                Me.DialogResult = System.Windows.Forms.DialogResult.Abort
                Me.Tag = iError
            Finally
                'Fixing internal bug #1-B3JF5X
                'Error message should not be thrown when saving the same variant as a new variant
                ' A save that lost the connection keeps Abort, and the screen selects no variant.
                If Me.DialogResult <> System.Windows.Forms.DialogResult.Abort Then
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    pVarScreen.VariableContainer = pVariables
                    ' The screen selects the variant by the text just saved.
                    pVarScreen.SelectedVariant = lVariantText
                End If
                'End of the fix #1-B3JF5X
                Me.Close()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Init runs here, but variants are only loaded in the Load event.
    ''' </summary>
    Public Sub New(ByVal iVariableContainer As BExVariables, ByVal iVarScreen As BExVarScreen)
        MyBase.New()

        InitializeComponent()

        pVariables = iVariableContainer
        pVarScreen = iVarScreen
        Init()
    End Sub

    ''' <summary>
    ''' Opens the variant iVariantKey with its name iVariantName in the name field; OK saves the screen's values
    ''' under the name then in the field, in place of that variant.
    ''' </summary>
    Public Sub New(ByVal iVariableContainer As BExVariables, ByVal iVarScreen As BExVarScreen, ByVal iVariantName As String, ByVal iVariantKey As String)
        Me.New(iVariableContainer, iVarScreen)
        txtVariantName.Text = iVariantName
        pVariantKey = iVariantKey
    End Sub

    Private Sub Init()
        cbxVariants.Items.Clear()
        rdbNew.Checked = True
        ' rdbNew is already checked by the designer, so CheckedChanged may not fire, and the
        ' enable states are applied directly.
        OnRadioButtonCheckChanged()
        Me.Text = BExVariableTexts.SaveVariant
        lblName.Text = BExVariableTexts.Name
        rdbNew.Text = BExVariableTexts.SaveAsNewVariant
        rdbOverwrite.Text = BExVariableTexts.OverwriteExistingVariant
    End Sub

    Private Sub OnRadioButtonCheckChanged()
        txtVariantName.Enabled = rdbNew.Checked
        cbxVariants.Enabled = rdbOverwrite.Checked
        CheckOKButtonEnabling()
    End Sub

    Private Sub rdbNew_CheckedChanged(ByVal iSender As System.Object, ByVal iEventArgs As System.EventArgs) Handles rdbNew.CheckedChanged
        OnRadioButtonCheckChanged()
    End Sub

    Private Sub rdbOverwrite_CheckedChanged(ByVal iSender As System.Object, ByVal iEventArgs As System.EventArgs) Handles rdbOverwrite.CheckedChanged
        OnRadioButtonCheckChanged()
    End Sub

    'Function which loads the values into the cbxVariants combobox able to load
    'all of the variants, from which the selected one has to be replaced with the new one.
    Private Sub LoadVariants()
        Dim lCol As System.Collections.Hashtable
        Dim lKey As String
        Dim lEntry As ComboBoxEntry
        Try
            ' Variants are reloaded from the container before the list is filled, and each entry
            ' maps a key to its display text.
            pVariables.LoadVariants()
            If Not pVariables.Variants Is Nothing Then
                lCol = pVariables.Variants
                cbxVariants.Items.Clear()
                ' Hashtable keys have no fixed order, so the list is not sorted.
                For Each lKey In lCol.Keys
                    lEntry = New ComboBoxEntry(lKey, CStr(lCol.Item(lKey)))
                    cbxVariants.Items.Add(lEntry)
                Next
            End If
        Catch iError As BExApplication.BExConnectionLostException
            Me.DialogResult = System.Windows.Forms.DialogResult.Abort
            ' The caller can read the lost-connection exception from Tag.
            Me.Tag = iError
        End Try
    End Sub

    Private Sub txtVariantName_TextChanged(ByVal iSender As System.Object, ByVal iEventArgs As System.EventArgs) Handles txtVariantName.TextChanged
        ' Whitespace-only names keep OK disabled while typing.
        cmdOk.Enabled = Not (Trim(txtVariantName.Text) = "")
    End Sub
End Class
