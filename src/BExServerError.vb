' Lists server messages in a list view, with an icon chosen by message type. Double-clicking a row
' fetches that message's long text through BExTextPool, writes it to an HTML file in the TEMP
' folder and opens that file with the shell. Init runs after InitializeComponent, sets the
' localized captions and fills the list. Each row stores its message in Tag so the double-click
' handler can get it back.
Option Explicit On 

Imports System.ComponentModel
Imports com.sap.bi.et.analyzer.api

''' <summary>
''' Summary description for BExServerError.
''' </summary>
''' Section based comments are generated using sandcastle, do not remove/modify the tags
''' <group>BEx Variable Screen</group> 
Partial Public Class BExServerError

    Private pMessages As BExMessages
    ''' <summary>
    ''' Pairs a key with display text; ToString returns the text, so a list control shows the text
    ''' while the key stays attached.
    ''' </summary>
    Private Class ListBoxEntry
        Private pKey As Object
        Private pText As String
        Public ReadOnly Property Key() As Object
            Get
                Return pKey
            End Get
        End Property

        Public Sub New(ByVal iKey As Object, ByVal iText As String)
            pKey = iKey
            pText = iText
        End Sub
        Public Overrides Function ToString() As String
            Return pText
        End Function
    End Class

    Public Sub New(ByVal iMessages As BExMessages)

        InitializeComponent()

        Init(iMessages)

    End Sub

    Private Sub AddMessageToList()
        Dim lImg As Integer
        Dim lItem As ListViewItem
        Dim lMsg As BExMessage

        For Each lMsg In pMessages
            ' Picks the image-list index: Error 0, Information and None 1, Warning and
            ' AbortImmediately 2, Success 3. Any other type keeps the index of the previous
            ' message, or 0 for the first.
            Select Case lMsg.MsgTy
                Case BExMessage.MessageType.AbortImmediately
                    lImg = 2
                Case BExMessage.MessageType.Error
                    lImg = 0
                Case BExMessage.MessageType.Information
                    lImg = 1
                Case BExMessage.MessageType.None
                    lImg = 1
                Case BExMessage.MessageType.Success
                    lImg = 3
                Case BExMessage.MessageType.Warning
                    lImg = 2
            End Select
            lItem = New ListViewItem(New String() {"", lMsg.Arbgb, lMsg.TextNR, lMsg.Text}, lImg)
            ' The double-click handler casts this Tag back to BExMessage.
            lItem.Tag = lMsg
            Me.lstErrors.Items.AddRange(New ListViewItem() {lItem})
        Next
    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        Me.Close()
    End Sub

    Private Shared Function GetLongText(ByVal iMessage As BExMessage) As String
        Dim lArbgb As String
        Dim lTextNR As String
        Dim lText As String
        Dim lLongText As String
        Dim lParm(3) As String
        Dim lFileName As String
        Dim lWriter As System.IO.StreamWriter
        ' A message with no message class has no long text; the empty result tells the caller to
        ' open nothing.
        If iMessage.Arbgb = "" Then
            GetLongText = ""
            Exit Function
        End If
        lArbgb = iMessage.Arbgb
        lTextNR = iMessage.TextNR
        lText = iMessage.Text
        lParm(0) = iMessage.MSGV1
        lParm(1) = iMessage.MSGV2
        lParm(2) = iMessage.MSGV3
        lParm(3) = iMessage.MSGV4
        lLongText = com.sap.bi.et.Communication.BExTextPool.BWMessageLongText(lArbgb, lTextNR, lText, lParm)
        ' When the long text is only the short text again, there is nothing extra to show, so no
        ' file is written.
        If lLongText = iMessage.Text Then
            GetLongText = ""
            Exit Function
        End If
        ' A fresh GUID in the name gives each double-click its own file; nothing here deletes
        ' these files afterwards.
        lFileName = System.Environment.GetEnvironmentVariable("TEMP") + "\BExError_" + com.sap.bi.et.common.BExGUID.GetGuid25() + ".html"
        lWriter = New System.IO.StreamWriter(lFileName)
        lWriter.Write(lLongText)
        lWriter.Close()
        GetLongText = lFileName
    End Function

    Private Sub Init(ByVal iMessages As BExMessages)
        Me.pMessages = iMessages
        Me.lblCheckError.Text = BExVariableTexts.CheckErrors
        Me.cmdOk.Text = BExVariableTexts.Ok
        Me.clhType.Text = BExVariableTexts.Type
        Me.clhMsgClass.Text = BExVariableTexts.MessageClass
        Me.clhNumber.Text = BExVariableTexts.MessageNumber
        Me.clhDescription.Text = BExVariableTexts.Description
        Me.Text = BExVariableTexts.VariableValueErrors
        If Me.pMessages.Count > 0 Then
            AddMessageToList()
        End If
    End Sub

    Private Sub lstErrors_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstErrors.DoubleClick
        Dim lMsg As BExMessage
        Dim lLongTextFileName As String
        If Me.lstErrors.SelectedItems.Count > 0 Then
            lMsg = CType(Me.lstErrors.SelectedItems(0).Tag, BExMessage)
            lLongTextFileName = GetLongText(lMsg)
            If lLongTextFileName <> "" Then
                ' The shell opens the .html file with whatever program is registered for that
                ' extension.
                System.Diagnostics.Process.Start(lLongTextFileName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Makes one byte per character from its Asc code, growing the array one slot each pass; an
    ''' empty string leaves the result Nothing.
    ''' </summary>
    Private Function StringToBytes(ByVal iString As String) As Byte()
        Dim lResultArray() As Byte
        Dim i As Integer
        For i = 0 To Len(iString) - 1
            ReDim Preserve lResultArray(i)
            lResultArray(i) = CType(Asc(Mid(iString, i + 1, 1)), Byte)
        Next
        StringToBytes = lResultArray
    End Function

End Class
