' Stand-in for the communication module (com.sap.bi.et.Communication): the text pool, message long texts and
' documentation addresses. It holds no translations and only the members the variable screen calls.
Imports com.sap.bi.et.analyzer.api

Namespace com.sap.bi.et.Communication

    Public NotInheritable Class BExTextPool

        ''' <summary>
        ''' The text of that number in the text pool: the English text passed in, with &amp;1, &amp;2... filled from
        ''' iArgs.
        ''' </summary>
        Public Shared Function BWTextReport(ByVal iPool As String, ByVal iNumber As String, ByVal iText As String, ByVal iArgs() As String) As String
            Return FillPlaceholders(iText, iArgs)
        End Function

        ''' <summary>
        ''' The query server's long text of a message as an HTML page, with &amp;1 to &amp;4 filled from iParams;
        ''' the short text itself when the server holds no long text for it.
        ''' </summary>
        Public Shared Function BWMessageLongText(ByVal iClass As String, ByVal iNumber As String, ByVal iText As String, ByVal iParams() As String) As String
            Dim lLongText As String = BExQueryServer.LongText(iClass, iNumber)
            If lLongText Is Nothing Then Return iText
            Dim lEncoded(If(iParams Is Nothing, -1, iParams.Length - 1)) As String
            For lIndex As Integer = 0 To lEncoded.Length - 1
                lEncoded(lIndex) = Net.WebUtility.HtmlEncode(iParams(lIndex))
            Next
            Return "<html><head><meta charset=""utf-8""><title>" & Net.WebUtility.HtmlEncode(iText) & "</title></head><body><h3>" & _
                   Net.WebUtility.HtmlEncode(iText) & "</h3><p>" & FillPlaceholders(lLongText, lEncoded) & "</p></body></html>"
        End Function

        ''' <summary>
        ''' Replaces &amp;1 ... &amp;n by the arguments, from the highest number down so that &amp;1 does not
        ''' take the start of &amp;10.
        ''' </summary>
        Friend Shared Function FillPlaceholders(ByVal iText As String, ByVal iArgs() As String) As String
            If iArgs Is Nothing Then Return iText
            For lIndex As Integer = iArgs.Length To 1 Step -1
                iText = iText.Replace("&" & lIndex, iArgs(lIndex - 1))
            Next
            Return iText
        End Function
    End Class

    Public NotInheritable Class BExURLServices

        Public Enum BExTopic
            Help
            PersonalizeVariables
        End Enum

        ''' <summary>
        ''' The documentation address of a topic under the base address that the environment setting
        ''' BEX_DOCU_URL gives (http://localhost/docu/ when unset); an object id becomes the anchor.
        ''' </summary>
        Public Shared Function GetDocuUrl(ByVal iTopic As BExTopic, Optional ByVal iObjectId As String = "", Optional ByVal iContext As Object = Nothing) As String
            Dim lBase As String = Environment.GetEnvironmentVariable("BEX_DOCU_URL")
            If String.IsNullOrEmpty(lBase) Then lBase = "http://localhost/docu/"
            Dim lUrl As String = lBase.TrimEnd("/"c) & "/" & iTopic.ToString().ToLowerInvariant() & ".html"
            If Not String.IsNullOrEmpty(iObjectId) Then lUrl = lUrl & "#" & iObjectId
            Return lUrl
        End Function
    End Class

End Namespace
