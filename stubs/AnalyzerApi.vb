' Stand-in for the analyzer API (com.sap.bi.et.analyzer.api): the application, its data providers and the query
' server's messages. It holds only the members the variable screen calls; BExQueryServer fills it from its data file.
Namespace com.sap.bi.et.analyzer.api

    Public Class BExApplication
        Private ReadOnly pProperties As New BExApplicationProperties
        Private ReadOnly pDataProviders As New ArrayList

        ''' <summary>
        ''' Whether personalized variables still show on the variable screen.
        ''' </summary>
        Public Property ShowPersVariable() As Boolean

        Public ReadOnly Property Properties() As BExApplicationProperties
            Get
                Return pProperties
            End Get
        End Property

        ''' <summary>
        ''' The BExDataProvider objects of the queries about to run.
        ''' </summary>
        Public ReadOnly Property DataProviders() As ArrayList
            Get
                Return pDataProviders
            End Get
        End Property

        ''' <summary>
        ''' Thrown by every server call once the connection to the query server is gone.
        ''' </summary>
        Public Class BExConnectionLostException
            Inherits Exception
            Public Sub New(ByVal iMessage As String)
                MyBase.New(iMessage)
            End Sub
        End Class

        Public Class BExClientSideException
            Inherits Exception
        End Class
    End Class

    Public Class BExApplicationProperties
        Public Property ForceVarScreen() As Boolean
        ''' <summary>
        ''' Not empty when variable values are taken from a range of the workbook.
        ''' </summary>
        Public Property SetVarValuesFromRange() As String = ""
        ''' <summary>
        ''' Data provider name to True where that data provider reuses its saved variable values.
        ''' </summary>
        Public ReadOnly Property DPListSaveAndReuseVar() As New Hashtable
    End Class

    Public Class BExDataProvider
        Public Property name() As String
        Public ReadOnly Property Request() As New BExRequest
    End Class

    Public Class BExRequest
        Public Property Handle() As String
    End Class

    Public Class BExMessages
        Inherits System.Collections.ObjectModel.Collection(Of BExMessage)
    End Class

    Public Class BExMessage
        Public Enum MessageType
            None
            Success
            Information
            Warning
            [Error]
            AbortImmediately
        End Enum

        Public Property MsgTy() As MessageType
        ''' <summary>Message class.</summary>
        Public Property Arbgb() As String
        Public Property TextNR() As String
        Public Property Text() As String
        Public Property MSGV1() As String
        Public Property MSGV2() As String
        Public Property MSGV3() As String
        Public Property MSGV4() As String
    End Class

End Namespace
