' Stand-in for the analyzer API's variables (com.sap.bi.et.analyzer.api.variables): the variables container that a
' host hands to the variable screen, its variables and their values. Every server call goes to BExQueryServer.
Imports com.sap.bi.et.analyzer.api
Imports com.sap.bi.et.selector.api

Namespace com.sap.bi.et.analyzer.api.variables

    Public Class BExVariables
        Implements IEnumerable

        Private ReadOnly pServer As BExQueryServer
        Private ReadOnly pMessages As New BExMessages
        Private pVariants As Hashtable
        Private pSubmitted As Boolean

        ''' <summary>
        ''' The variables of the queries that iServer holds.
        ''' </summary>
        Public Sub New(ByVal iServer As BExQueryServer)
            pServer = iServer
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return pServer.Variables.Count
            End Get
        End Property

        ''' <summary>
        ''' Variable name to BExVariable.
        ''' </summary>
        Public ReadOnly Property SingleVariables() As SortedList
            Get
                Return pServer.Variables
            End Get
        End Property

        Public ReadOnly Property Application() As BExApplication
            Get
                Return pServer.Application
            End Get
        End Property

        ''' <summary>
        ''' The messages of the last check.
        ''' </summary>
        Public ReadOnly Property Messages() As BExMessages
            Get
                Return pMessages
            End Get
        End Property

        Public ReadOnly Property Submitted() As Boolean
            Get
                Return pSubmitted
            End Get
        End Property

        ''' <summary>
        ''' Variant key to variant name, as of the last LoadVariants.
        ''' </summary>
        Public ReadOnly Property Variants() As Hashtable
            Get
                Return pVariants
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return pServer.Variables.Values.GetEnumerator()
        End Function

        ''' <summary>
        ''' Has the server check the current values; False when it gave an error.
        ''' </summary>
        Public Function CheckVariables() As Boolean
            Return pServer.Check(pMessages)
        End Function

        Public Function SubmitVariables() As BExVariables
            pSubmitted = CheckVariables()
            Return Me
        End Function

        Public Sub LoadVariants()
            pVariants = pServer.GetVariants()
        End Sub

        ''' <summary>
        ''' Stores the current values as a new variant named iName.
        ''' </summary>
        Public Function SaveVariant(ByVal iName As String) As BExVariables
            pServer.SaveVariant(iName)
            Return Me
        End Function

        Public Sub DeleteVariant(ByVal iKey As String)
            pServer.DeleteVariant(iKey)
        End Sub

        ''' <summary>
        ''' Puts the values of variant iKey into the variables.
        ''' </summary>
        Public Function SetVariant(ByVal iKey As String) As BExVariables
            pServer.SetVariant(iKey)
            Return Me
        End Function

        ''' <summary>
        ''' Personalizes the named variables with their current values.
        ''' </summary>
        Public Function PersonalizeVariable(ByVal iNames As IList) As BExVariables
            pServer.Personalize(iNames, BExVariable.VariablePersonalization.Personalized)
            Return Me
        End Function

        Public Function DeletePersonalizeVariable(ByVal iName As String) As BExVariables
            pServer.Personalize(New String() {iName}, BExVariable.VariablePersonalization.NotPersonalized)
            Return Me
        End Function

        ''' <summary>
        ''' What value help needs for the variable; fills eActiveHierarchy for a hierarchy node variable.
        ''' </summary>
        Public Function GetF4Parameters(ByVal iName As String, ByVal eActiveHierarchy As ActiveHierarchy) As SelVHParameters
            Return pServer.GetF4Parameters(iName, eActiveHierarchy)
        End Function

        Public Class ActiveHierarchy
            Public Name As String
            Public Version As String
            ''' <summary>yyyyMMdd</summary>
            Public HierDate As String
        End Class
    End Class

    Public Class BExVariable
        Public Enum VariableType
            [Single] = 0
            VARTYP_CHARACTERISTIC = 0
            Node = 1
            VARTYP_HIERARCHY_NODE = 1
            Hierarchy = 2
            VARTYP_FORMULA = 2
            CalendarDay = 3
            VARTYP_CURRENCY = 3
            CalendarWeek = 4
            VARTYP_UNIT = 4
        End Enum

        Public Enum VariableEntryType
            OPTIONAL_ENTRY
            IS_ENTRY
            PARAMETER_ENTRY
        End Enum

        Public Enum VariableParameterSelection
            ''' <summary>One value.</summary>
            ParamInterval = 0
            [Single] = 0
            ''' <summary>One range.</summary>
            Intervals = 1
            Interval = 1
            ''' <summary>Values and ranges, exclusion allowed.</summary>
            MultiInt = 2
            Multiple = 2
            ''' <summary>Many single values.</summary>
            MultipleValues = 3
            MultipleSingle = 3
        End Enum

        Public Enum VariablePersonalization
            COMMON = 0
            NotPersonalized = 0
            Personalized = 1
        End Enum

        Public Property Name() As String
        Public Property Text() As String
        ''' <summary>Request handle of the variable's data provider; empty for a common variable.</summary>
        Public Property Handle() As String
        ''' <summary>The InfoObject whose values the variable takes.</summary>
        Public Property ObjectName() As String
        Public Property QueryTitle() As String = ""
        Public Property Rank() As Integer
        Public Property VarType() As VariableType
        Public Property EntryType() As VariableEntryType
        Public Property ParameterSelection() As VariableParameterSelection
        Public Property Personalized() As VariablePersonalization
        Public ReadOnly Property VariableValues() As New BExValues
        ''' <summary>The active hierarchy of a node variable.</summary>
        Friend Hierarchy As New BExVariables.ActiveHierarchy
    End Class

    Public Class BExValues
        Implements IEnumerable

        Private ReadOnly pValues As New ArrayList

        ''' <summary>
        ''' One value: sign (I/E), operator (EQ, BT...), internal and external low and high, and texts.
        ''' </summary>
        Public Class VariableValue
            Public Sign As String
            Public [Operator] As String
            Public LowInt As String
            Public HighInt As String
            Public VarLowExt As String
            Public VarHighExt As String
            Public VarLowText As String
            Public VarHighText As String
            Public VarID As String
            Public VarHandle As String

            Friend Function Copy() As VariableValue
                Return CType(MemberwiseClone(), VariableValue)
            End Function
        End Class

        Public Sub RemoveAll()
            pValues.Clear()
        End Sub

        ''' <summary>
        ''' Adds one value.
        ''' </summary>
        Public Sub SetValue(ByVal iValue As VariableValue)
            pValues.Add(New BExValue(iValue))
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return pValues.GetEnumerator()
        End Function
    End Class

    Public Class BExValue
        Private ReadOnly pValue As BExValues.VariableValue

        Friend Sub New(ByVal iValue As BExValues.VariableValue)
            pValue = iValue
        End Sub

        Public Function GetValue() As BExValues.VariableValue
            Return pValue
        End Function
    End Class

End Namespace
