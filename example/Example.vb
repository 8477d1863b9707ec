Imports com.sap.bi.et.analyzer.api
Imports com.sap.bi.et.analyzer.api.variables

''' <summary>
''' The host's side: loads the query server data file named on the command line, opens the variable screen on its
''' variables, then prints the result, any exception and each variable's values.
''' </summary>
Module Example
    Sub Main(ByVal iArgs() As String)
        Dim lVariables As New BExVariables(New BExQueryServer(iArgs(0)))
        Dim lScreen As New BExVarScreen(lVariables)
        Console.WriteLine("DialogResult: " & lScreen.ShowDialog().ToString())
        If lScreen.Tag IsNot Nothing Then Console.WriteLine("Exception: " & lScreen.Tag.ToString())
        For Each lVariable As BExVariable In lVariables
            Console.Write(lVariable.Name & ":")
            For Each lValue As BExValue In lVariable.VariableValues
                With lValue.GetValue
                    Console.Write(" " & .Sign & " " & .Operator & " " & .LowInt & If(.Operator = "BT", " " & .HighInt, "") & ";")
                End With
            Next
            Console.WriteLine()
        Next
    End Sub
End Module
