' Stand-in for the shared common module (com.sap.bi.et.common): the shared image list, GUIDs and error reports.
' It holds only the members the variable screen calls.
Namespace com.sap.bi.et.common

    ''' <summary>
    ''' The shared 16x16 images. The stand-in holds blank placeholders, indexes 0 to 30.
    ''' </summary>
    Public NotInheritable Class BExSharedImageList
        Private Shared pSmallImageList As ImageList

        Public Shared ReadOnly Property SmallImageList() As ImageList
            Get
                If pSmallImageList Is Nothing Then
                    pSmallImageList = New ImageList
                    pSmallImageList.ImageSize = New Size(16, 16)
                    For lIndex As Integer = 0 To 30
                        pSmallImageList.Images.Add(New Bitmap(16, 16))
                    Next
                End If
                Return pSmallImageList
            End Get
        End Property
    End Class

    Public NotInheritable Class BExGUID
        ''' <summary>
        ''' A new unique id of 25 characters: a GUID's 32 hex digits cut to 25.
        ''' </summary>
        Public Shared Function GetGuid25() As String
            Return Guid.NewGuid().ToString("N").Substring(0, 25).ToUpperInvariant()
        End Function
    End Class

    Public NotInheritable Class BExXMessage
        ''' <summary>
        ''' Reports an exception to the user in a message box with its message.
        ''' </summary>
        Public Shared Sub RaiseXMessage(ByVal iException As Exception)
            MessageBox.Show(iException.Message, iException.GetType().Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Sub
    End Class

End Namespace
