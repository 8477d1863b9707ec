''' <summary>
''' The query server stand-in's check, through the variables container as the screen calls it.
''' </summary>
Public Class ServerTests

    Private Shared Sub SetValues(ByVal iContainer As BExVariables, ByVal iVariable As String, ByVal ParamArray iValues() As String)
        Dim lVariable As BExVariable = CType(iContainer.SingleVariables(iVariable), BExVariable)
        lVariable.VariableValues.RemoveAll()
        For Each lValue As String In iValues
            Dim lParts() As String = lValue.Split(" "c)
            lVariable.VariableValues.SetValue(New BExValues.VariableValue With {.Sign = lParts(0), .Operator = lParts(1), .LowInt = lParts(2), .HighInt = If(lParts.Length > 3, lParts(3), "")})
        Next
    End Sub

    <Theory>
    <InlineData("ZCOUNTRY", "001 Enter a value for variable Country|Country", "I EQ ")>
    <InlineData("ZCOUNTRY", "002 Value XX does not exist for variable Country|Country|XX|0COUNTRY", "I EQ XX")>
    <InlineData("ZYEARS", "002 Value 2099 does not exist for variable Calendar Year Interval|Calendar Year Interval|2099|0CALYEAR", "I BT 2024 2099")>
    <InlineData("ZCOUNTRY", "003 Variable Country takes at most 1 entries; 2 given|Country|1|2", "I EQ DE", "I EQ FR")>
    <InlineData("ZCURRENCY", "004 Variable Currencies takes no ranges (EUR - USD)|Currencies|EUR - USD", "I BT EUR USD")>
    <InlineData("ZMATERIAL", "", "I EQ M-100", "E BT M-200 M-300", "I EQ M-400")>
    <InlineData("ZKEYDATE", "", "I EQ 20270230")>
    Public Sub CheckReportsEachBrokenRuleWithItsParameters(ByVal iVariable As String, ByVal iExpected As String, ByVal ParamArray iValues() As String)
        Dim lContainer As BExVariables = NewContainer(DataFile())
        SetValues(lContainer, iVariable, iValues)
        Assert.Equal(iExpected = "", lContainer.CheckVariables())
        Assert.Equal(iExpected, String.Join("", lContainer.Messages.Select(Function(lMessage) lMessage.TextNR & " " & lMessage.Text & "|" & lMessage.MSGV1 & If(lMessage.MSGV2 Is Nothing, "", "|" & lMessage.MSGV2) & If(lMessage.MSGV3 Is Nothing, "", "|" & lMessage.MSGV3))))
        Assert.All(lContainer.Messages, Sub(lMessage)
                                            Assert.Equal("BEXVAR", lMessage.Arbgb)
                                            Assert.Equal(BExMessage.MessageType.Error, lMessage.MsgTy)
                                        End Sub)
    End Sub

    <Fact>
    Public Sub AValueWithoutSignOrOperatorCountsAsASingleValue()
        Dim lContainer As BExVariables = NewContainer(DataFile())
        CType(lContainer.SingleVariables("ZCURRENCY"), BExVariable).VariableValues.SetValue(New BExValues.VariableValue With {.LowInt = "EUR", .HighInt = "XX"})
        Assert.True(lContainer.SubmitVariables().Submitted)
    End Sub
End Class
