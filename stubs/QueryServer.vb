' Stand-in for the query server behind the analyzer API. It runs in-process and loads one data file (see
' sample.xml): data providers, application settings, variables with their values, the values each InfoObject
' holds, and saved variants. It checks values, stores variants and personalization in memory for the run, and
' answers value help. Once the data file is gone, every server call throws BExConnectionLostException.
Imports com.sap.bi.et.analyzer.api.variables
Imports com.sap.bi.et.common
Imports com.sap.bi.et.Communication
Imports com.sap.bi.et.selector.api

Namespace com.sap.bi.et.analyzer.api

    Public Class BExQueryServer
        Friend Const cMessageClass As String = "BEXVAR"
        ''' <summary>The handle of common variables, which no data provider has.</summary>
        Private Const cCommonHandle As String = "COMMON"

        ''' <summary>
        ''' Message number to short text and long text, with &amp;1 variable, &amp;2 value or limit, &amp;3 InfoObject or count.
        ''' </summary>
        Private Shared ReadOnly pCatalog As New Hashtable From {
            {"001", New String() {"Enter a value for variable &1", "Variable &1 is mandatory: the query runs only when it has a value."}},
            {"002", New String() {"Value &2 does not exist for variable &1", "Variable &1 takes the values of InfoObject &3, and &2 is not one of them. Choose a value from the value help."}},
            {"003", New String() {"Variable &1 takes at most &2 entries; &3 given", "Variable &1 takes at most &2 values or ranges, and &3 were entered. Remove the ones you do not need."}},
            {"004", New String() {"Variable &1 takes no ranges (&2)", "Variable &1 takes single values only. Enter the range &2 as single values."}}}

        Private Shared pActive As BExQueryServer
        Private ReadOnly pDataFile As String
        Private ReadOnly pInfoObjects As New Hashtable
        Private ReadOnly pVariants As New Hashtable
        Friend ReadOnly Application As New BExApplication
        Friend ReadOnly Variables As New SortedList

        Private Class SavedVariant
            Public Name As String
            Public Values As New ArrayList
        End Class

        ''' <summary>
        ''' Loads iDataFile; the server loaded last answers value help.
        ''' </summary>
        Public Sub New(ByVal iDataFile As String)
            pDataFile = iDataFile
            Dim lRoot As XElement = XDocument.Load(iDataFile).Root
            Application.ShowPersVariable = CBool(Attr(lRoot, "showPersVariable", "false"))
            Application.Properties.ForceVarScreen = CBool(Attr(lRoot, "forceVarScreen", "false"))
            Application.Properties.SetVarValuesFromRange = Attr(lRoot, "setVarValuesFromRange", "")
            For Each lElement As XElement In lRoot.Elements("infoobject")
                Dim lValues As New ArrayList
                For Each lValue As XElement In lElement.Elements("value")
                    lValues.Add(New String() {Attr(lValue, "key", ""), Attr(lValue, "text", ""), Attr(lValue, "node", Nothing)})
                Next
                pInfoObjects(Attr(lElement, "name", "")) = lValues
            Next
            Dim lQueries As New Hashtable
            For Each lElement As XElement In lRoot.Elements("dataprovider")
                Dim lProvider As New BExDataProvider With {.name = Attr(lElement, "name", "")}
                lProvider.Request.Handle = Attr(lElement, "handle", "")
                Application.DataProviders.Add(lProvider)
                Application.Properties.DPListSaveAndReuseVar(lProvider.name) = CBool(Attr(lElement, "reuse", "false"))
                lQueries(lProvider.Request.Handle) = Attr(lElement, "query", "")
            Next
            For Each lElement As XElement In lRoot.Elements("variable")
                Dim lVariable As New BExVariable With {
                    .Name = Attr(lElement, "name", ""), .Text = Attr(lElement, "text", ""),
                    .ObjectName = Attr(lElement, "infoobject", ""), .Handle = Attr(lElement, "handle", ""),
                    .Rank = CInt(Attr(lElement, "rank", "0")),
                    .VarType = CType([Enum].Parse(GetType(BExVariable.VariableType), Attr(lElement, "type", "Single")), BExVariable.VariableType),
                    .EntryType = CType([Enum].Parse(GetType(BExVariable.VariableEntryType), Attr(lElement, "entry", "OPTIONAL_ENTRY")), BExVariable.VariableEntryType),
                    .ParameterSelection = CType([Enum].Parse(GetType(BExVariable.VariableParameterSelection), Attr(lElement, "selection", "ParamInterval")), BExVariable.VariableParameterSelection),
                    .Personalized = If(CBool(Attr(lElement, "personalized", "false")), BExVariable.VariablePersonalization.Personalized, BExVariable.VariablePersonalization.NotPersonalized)}
                If lVariable.Handle = "" Then lVariable.Handle = cCommonHandle
                lVariable.QueryTitle = CStr(If(lQueries(lVariable.Handle), ""))
                lVariable.Hierarchy.Name = Attr(lElement, "hierarchy", Nothing)
                lVariable.Hierarchy.Version = Attr(lElement, "hierarchyVersion", "")
                lVariable.Hierarchy.HierDate = Attr(lElement, "hierarchyDate", "")
                Variables.Add(lVariable.Name, lVariable)
                For Each lValue As XElement In lElement.Elements("value")
                    lVariable.VariableValues.SetValue(NewValue(lVariable, lValue))
                Next
            Next
            For Each lElement As XElement In lRoot.Elements("variant")
                Dim lVariant As New SavedVariant With {.Name = Attr(lElement, "name", "")}
                For Each lValue As XElement In lElement.Elements("value")
                    lVariant.Values.Add(NewValue(CType(Variables(Attr(lValue, "variable", "")), BExVariable), lValue))
                Next
                pVariants(Attr(lElement, "key", "")) = lVariant
            Next
            pActive = Me
        End Sub

        Friend Shared ReadOnly Property Active() As BExQueryServer
            Get
                Return pActive
            End Get
        End Property

        Private Shared Function Attr(ByVal iElement As XElement, ByVal iName As String, ByVal iDefault As String) As String
            Dim lAttribute As XAttribute = iElement.Attribute(iName)
            If lAttribute Is Nothing Then Return iDefault
            Return lAttribute.Value
        End Function

        ''' <summary>
        ''' A value of iVariable from a value element, with its texts from the InfoObject; a node's HighInt holds the
        ''' node's InfoObject name, as the variable screen writes it.
        ''' </summary>
        Private Function NewValue(ByVal iVariable As BExVariable, ByVal iElement As XElement) As BExValues.VariableValue
            Dim lValue As New BExValues.VariableValue With {
                .Sign = Attr(iElement, "sign", "I"), .Operator = Attr(iElement, "operator", "EQ"),
                .LowInt = Attr(iElement, "low", ""), .HighInt = Attr(iElement, "high", ""),
                .VarID = iVariable.Name, .VarHandle = iVariable.Handle}
            lValue.VarLowExt = lValue.LowInt
            lValue.VarHighExt = lValue.HighInt
            Dim lLow() As String = FindValue(iVariable.ObjectName, lValue.LowInt)
            If lLow IsNot Nothing Then
                lValue.VarLowText = lLow(1)
                If lLow(2) IsNot Nothing Then lValue.HighInt = lLow(2)
            End If
            Dim lHigh() As String = FindValue(iVariable.ObjectName, lValue.VarHighExt)
            If lHigh IsNot Nothing Then lValue.VarHighText = lHigh(1)
            Return lValue
        End Function

        ''' <summary>
        ''' The values an InfoObject holds, each {key, text, node InfoObject name or Nothing}; Nothing when the
        ''' data file lists none, and then the InfoObject takes any value.
        ''' </summary>
        Friend Function InfoObjectValues(ByVal iInfoObject As String) As ArrayList
            Connect()
            Return CType(pInfoObjects(iInfoObject), ArrayList)
        End Function

        Private Function FindValue(ByVal iInfoObject As String, ByVal iKey As String) As String()
            Dim lValues As ArrayList = CType(pInfoObjects(iInfoObject), ArrayList)
            If lValues Is Nothing Then Return Nothing
            For Each lValue As String() In lValues
                If lValue(0) = iKey Then Return lValue
            Next
            Return Nothing
        End Function

        Private Sub Connect()
            If Not IO.File.Exists(pDataFile) Then
                Throw New BExApplication.BExConnectionLostException("The connection to the query server is lost: " & pDataFile & " is gone.")
            End If
        End Sub

        Friend Shared Function LongText(ByVal iClass As String, ByVal iNumber As String) As String
            If iClass <> cMessageClass OrElse Not pCatalog.ContainsKey(iNumber) Then Return Nothing
            Return CType(pCatalog(iNumber), String())(1)
        End Function

        Private Shared Sub AddError(ByVal iMessages As BExMessages, ByVal iNumber As String, ByVal ParamArray iParams() As String)
            ReDim Preserve iParams(3)
            iMessages.Add(New BExMessage With {
                .MsgTy = BExMessage.MessageType.Error, .Arbgb = cMessageClass, .TextNR = iNumber,
                .Text = BExTextPool.FillPlaceholders(CType(pCatalog(iNumber), String())(0), iParams),
                .MSGV1 = iParams(0), .MSGV2 = iParams(1), .MSGV3 = iParams(2), .MSGV4 = iParams(3)})
        End Sub

        ''' <summary>
        ''' Checks every variable's values into iMessages and returns False on an error: a mandatory variable without
        ''' a value, more entries or ranges than its parameter selection takes, a value its InfoObject does not hold.
        ''' Entries with an empty low value count as no value; no sign or operator counts as I / EQ.
        ''' </summary>
        Friend Function Check(ByVal iMessages As BExMessages) As Boolean
            Connect()
            iMessages.Clear()
            For Each lVariable As BExVariable In Variables.Values
                Dim lEntries As New ArrayList
                For Each lValue As BExValue In lVariable.VariableValues
                    If Trim(lValue.GetValue.LowInt) <> "" Then lEntries.Add(lValue.GetValue)
                Next
                If lEntries.Count = 0 Then
                    If lVariable.EntryType <> BExVariable.VariableEntryType.OPTIONAL_ENTRY Then AddError(iMessages, "001", lVariable.Text)
                    Continue For
                End If
                Dim lMaximum As Integer = Integer.MaxValue
                Select Case lVariable.ParameterSelection
                    Case BExVariable.VariableParameterSelection.Single, BExVariable.VariableParameterSelection.Interval
                        lMaximum = 1
                End Select
                If lEntries.Count > lMaximum Then AddError(iMessages, "003", lVariable.Text, CStr(lMaximum), CStr(lEntries.Count))
                For Each lValue As BExValues.VariableValue In lEntries
                    Dim lKeys As New ArrayList From {lValue.LowInt}
                    If lValue.Operator = "BT" Then
                        If lVariable.ParameterSelection = BExVariable.VariableParameterSelection.Single _
                            OrElse lVariable.ParameterSelection = BExVariable.VariableParameterSelection.MultipleSingle Then
                            AddError(iMessages, "004", lVariable.Text, lValue.LowInt & " - " & lValue.HighInt)
                        End If
                        lKeys.Add(lValue.HighInt)
                    End If
                    For Each lKey As String In lKeys
                        If pInfoObjects.ContainsKey(lVariable.ObjectName) AndAlso FindValue(lVariable.ObjectName, lKey) Is Nothing Then
                            AddError(iMessages, "002", lVariable.Text, lKey, lVariable.ObjectName)
                        End If
                    Next
                Next
            Next
            Return iMessages.Count = 0
        End Function

        ''' <summary>
        ''' Variant key to name.
        ''' </summary>
        Friend Function GetVariants() As Hashtable
            Connect()
            Dim lVariants As New Hashtable
            For Each lKey As String In pVariants.Keys
                lVariants(lKey) = CType(pVariants(lKey), SavedVariant).Name
            Next
            Return lVariants
        End Function

        ''' <summary>
        ''' Stores a copy of every variable's current values under a new key and iName.
        ''' </summary>
        Friend Sub SaveVariant(ByVal iName As String)
            Connect()
            Dim lVariant As New SavedVariant With {.Name = iName}
            For Each lVariable As BExVariable In Variables.Values
                For Each lValue As BExValue In lVariable.VariableValues
                    lVariant.Values.Add(lValue.GetValue.Copy())
                Next
            Next
            pVariants(BExGUID.GetGuid25()) = lVariant
        End Sub

        Friend Sub DeleteVariant(ByVal iKey As String)
            Connect()
            pVariants.Remove(iKey)
        End Sub

        ''' <summary>
        ''' Replaces the values of each variable the variant holds by the variant's values.
        ''' </summary>
        Friend Sub SetVariant(ByVal iKey As String)
            Connect()
            Dim lVariant As SavedVariant = CType(pVariants(iKey), SavedVariant)
            If lVariant Is Nothing Then Return
            Dim lCleared As New Hashtable
            For Each lValue As BExValues.VariableValue In lVariant.Values
                Dim lVariable As BExVariable = CType(Variables(lValue.VarID), BExVariable)
                If Not lCleared.ContainsKey(lValue.VarID) Then
                    lVariable.VariableValues.RemoveAll()
                    lCleared(lValue.VarID) = True
                End If
                lVariable.VariableValues.SetValue(lValue.Copy())
            Next
        End Sub

        Friend Sub Personalize(ByVal iNames As IEnumerable, ByVal iState As BExVariable.VariablePersonalization)
            Connect()
            For Each lName As String In iNames
                CType(Variables(lName), BExVariable).Personalized = iState
            Next
        End Sub

        Friend Function GetF4Parameters(ByVal iName As String, ByVal eActiveHierarchy As BExVariables.ActiveHierarchy) As SelVHParameters
            Connect()
            Dim lVariable As BExVariable = CType(Variables(iName), BExVariable)
            If lVariable.VarType = BExVariable.VariableType.Node AndAlso lVariable.Hierarchy.Name IsNot Nothing Then
                eActiveHierarchy.Name = lVariable.Hierarchy.Name
                eActiveHierarchy.Version = lVariable.Hierarchy.Version
                eActiveHierarchy.HierDate = lVariable.Hierarchy.HierDate
            End If
            Return New SelVHParameters With {.InfoObject = lVariable.ObjectName, .SessionHandle = lVariable.Handle}
        End Function
    End Class

End Namespace
