' Stand-in for the value selector module's types (com.sap.bi.et.selector.api and com.sap.bi.et.selector): the
' selection context, the selected values and their enums. It holds only the members the variable screen calls;
' where the screen and the personalize dialog name one value two ways, both names stand for it.
Namespace com.sap.bi.et.selector.api

    Public Enum SELTPresentation
        SEL_TPRESP_UNDEFINED
        SEL_TPRESP_KEY
        SEL_TPRESP_TEXT
        ''' <summary>[key] text</summary>
        SEL_TPRESP_KEY_TEXT
        ''' <summary>text [key]</summary>
        SEL_TPRESP_TEXT_KEY
    End Enum

    Public Enum SELTSelectorType
        SEL_TYPE_HIERARCHY_SELECTION = 0
        SINGLE_SELECTOR = 0
        SEL_TYPE_MULTIPLE_VALUES = 1
        MULTI_SELECTOR = 1
    End Enum

    ''' <summary>
    ''' How many values, ranges or nodes a selection takes: ONE and ZERO_ONE at most one, ZERO_MORE any number.
    ''' </summary>
    Public Enum SELTMultiplicity
        SEL_TMULTIP_UNDEF = 0
        ZERO_ONE = 0
        SEL_TMULTIP_SINGLE = 1
        ONE = 1
        SEL_TMULTIP_MULTI = 2
        ZERO_MORE = 2
    End Enum

    Public Enum SELTLowHighFlag
        SEL_TLHFLAG_LOW = 0
        SEL_TLHFLAG_HIGH = 1
        FlagSet = 1
    End Enum

    Public Enum SELTCaller
        SEL_TCALLER_VARIABLE
        REPBEx
    End Enum

    Public Enum SELTReadMode
        SEL_READMODE_ON_DEMAND
        ALWAYS
    End Enum

    Public Interface ISelFullSelectedValue
        Property ValueSign() As String
        Property ValueOperator() As String
        Property ValueLowInt() As String
        Property ValueHighInt() As String
        Property ValueLowIntNC() As String
        Property ValueHighIntNC() As String
        Property ValueLowExt() As String
        Property ValueHighExt() As String
        Property ValueLowExtNC() As String
        Property ValueHighExtNC() As String
        Property ValueLowText() As String
        Property ValueHighText() As String
        Property LowFlag() As SELTLowHighFlag
        Property HighFlag() As SELTLowHighFlag
        Property InfoObjectName() As String
        Property NodeIObjName() As String
        Property HierName() As String
        Property HierNameFlag() As SELTLowHighFlag
    End Interface

    Public Interface ISelFullSelectedValues
        Inherits IEnumerable
        ReadOnly Property Count() As Integer
        Default ReadOnly Property Item(ByVal iIndex As Integer) As ISelFullSelectedValue
        Sub Add(ByVal iValue As ISelFullSelectedValue)
        Function CreateSelectedValue() As ISelFullSelectedValue
    End Interface

    ''' <summary>
    ''' The InfoObject a selector works on and how much it may select.
    ''' </summary>
    Public Interface ISelAttribute
        Property TechName() As String
        Property ValueMultiplicity() As SELTMultiplicity
        Property RangeMultiplicity() As SELTMultiplicity
        Property HierMultiplicity() As SELTMultiplicity
        Property AllowExcludeOption() As Boolean
        Property AllowFavourites() As Boolean
        Property AllowHistory() As Boolean
        Property AllowRestrictions() As Boolean
        Property AllowSettings() As Boolean
        Property MetaDataLoaded() As Boolean
        Property MaxRows() As Integer
        Property SessionHandle() As String
        Property ReadMode() As SELTReadMode
    End Interface

    Public Interface ISelSelector
        Property SelectorContext() As SelContext
        Property Selections() As ISelFullSelectedValues
    End Interface

    Public Class SelSelectedValue
        Implements ISelFullSelectedValue
        Public Property ValueSign() As String Implements ISelFullSelectedValue.ValueSign
        Public Property ValueOperator() As String Implements ISelFullSelectedValue.ValueOperator
        Public Property ValueLowInt() As String Implements ISelFullSelectedValue.ValueLowInt
        Public Property ValueHighInt() As String Implements ISelFullSelectedValue.ValueHighInt
        Public Property ValueLowIntNC() As String Implements ISelFullSelectedValue.ValueLowIntNC
        Public Property ValueHighIntNC() As String Implements ISelFullSelectedValue.ValueHighIntNC
        Public Property ValueLowExt() As String Implements ISelFullSelectedValue.ValueLowExt
        Public Property ValueHighExt() As String Implements ISelFullSelectedValue.ValueHighExt
        Public Property ValueLowExtNC() As String Implements ISelFullSelectedValue.ValueLowExtNC
        Public Property ValueHighExtNC() As String Implements ISelFullSelectedValue.ValueHighExtNC
        Public Property ValueLowText() As String Implements ISelFullSelectedValue.ValueLowText
        Public Property ValueHighText() As String Implements ISelFullSelectedValue.ValueHighText
        Public Property LowFlag() As SELTLowHighFlag Implements ISelFullSelectedValue.LowFlag
        Public Property HighFlag() As SELTLowHighFlag Implements ISelFullSelectedValue.HighFlag
        Public Property InfoObjectName() As String Implements ISelFullSelectedValue.InfoObjectName
        Public Property NodeIObjName() As String Implements ISelFullSelectedValue.NodeIObjName
        Public Property HierName() As String Implements ISelFullSelectedValue.HierName
        Public Property HierNameFlag() As SELTLowHighFlag Implements ISelFullSelectedValue.HierNameFlag
    End Class

    Public Class SelSelectedValues
        Implements ISelFullSelectedValues

        Private ReadOnly pValues As New ArrayList

        Public Sub New(ByVal iName As String)
        End Sub

        Public ReadOnly Property Count() As Integer Implements ISelFullSelectedValues.Count
            Get
                Return pValues.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal iIndex As Integer) As ISelFullSelectedValue Implements ISelFullSelectedValues.Item
            Get
                Return CType(pValues(iIndex), ISelFullSelectedValue)
            End Get
        End Property

        Public Sub Add(ByVal iValue As ISelFullSelectedValue) Implements ISelFullSelectedValues.Add
            pValues.Add(iValue)
        End Sub

        Public Function CreateSelectedValue() As ISelFullSelectedValue Implements ISelFullSelectedValues.CreateSelectedValue
            Return New SelSelectedValue
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return pValues.GetEnumerator()
        End Function

        ''' <summary>
        ''' Equal when both hold the same values in the same order: sign, operator, low and high keys and node.
        ''' </summary>
        Public Overrides Function Equals(ByVal iOther As Object) As Boolean
            Dim lOther As ISelFullSelectedValues = TryCast(iOther, ISelFullSelectedValues)
            If lOther Is Nothing OrElse lOther.Count <> Count Then Return False
            For lIndex As Integer = 0 To Count - 1
                If ValueKey(Item(lIndex)) <> ValueKey(lOther(lIndex)) Then Return False
            Next
            Return True
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return Count
        End Function

        Private Shared Function ValueKey(ByVal iValue As ISelFullSelectedValue) As String
            Return String.Join(vbTab, iValue.ValueSign, iValue.ValueOperator, iValue.ValueLowExtNC, iValue.ValueHighExtNC, iValue.NodeIObjName)
        End Function
    End Class

    Public Class SelAttribute
        Implements ISelAttribute
        Public Property TechName() As String Implements ISelAttribute.TechName
        Public Property ValueMultiplicity() As SELTMultiplicity Implements ISelAttribute.ValueMultiplicity
        Public Property RangeMultiplicity() As SELTMultiplicity Implements ISelAttribute.RangeMultiplicity
        Public Property HierMultiplicity() As SELTMultiplicity Implements ISelAttribute.HierMultiplicity
        Public Property AllowExcludeOption() As Boolean Implements ISelAttribute.AllowExcludeOption
        Public Property AllowFavourites() As Boolean Implements ISelAttribute.AllowFavourites
        Public Property AllowHistory() As Boolean Implements ISelAttribute.AllowHistory
        Public Property AllowRestrictions() As Boolean Implements ISelAttribute.AllowRestrictions
        Public Property AllowSettings() As Boolean Implements ISelAttribute.AllowSettings
        Public Property MetaDataLoaded() As Boolean Implements ISelAttribute.MetaDataLoaded
        Public Property MaxRows() As Integer = 100 Implements ISelAttribute.MaxRows
        Public Property SessionHandle() As String Implements ISelAttribute.SessionHandle
        Public Property ReadMode() As SELTReadMode Implements ISelAttribute.ReadMode
    End Class

    ''' <summary>
    ''' Marks a context whose values come from a hierarchy.
    ''' </summary>
    Public Class SelHierMetaData
    End Class

    ''' <summary>
    ''' What value help needs for a variable.
    ''' </summary>
    Public Class SelVHParameters
        Public Property InfoObject() As String
        Public Property SessionHandle() As String
    End Class

    Public Class SelContext
        Public Property SelectorType() As SELTSelectorType
        Public Property SelectionObject() As ISelAttribute
        Public Property ValueSource() As Object
        Public Property DisplayFormat() As SELTPresentation
        Public Property Selections() As ISelFullSelectedValues = New SelSelectedValues("context")
        Public Property HierarchyName() As String
    End Class

    Public NotInheritable Class SELContextFactory

        ''' <summary>
        ''' A context for the values of InfoObject iInfoObject.
        ''' </summary>
        Public Shared Function GetDefaultContext(ByVal iCaller As SELTCaller, ByVal iInfoObject As String, ByVal iDocuObjectId As String) As SelContext
            Return New SelContext With {.SelectionObject = New SelAttribute With {.TechName = iInfoObject}}
        End Function

        ''' <summary>
        ''' A context for value help on iSelectionObject with the variable's value-help parameters and active
        ''' hierarchy.
        ''' </summary>
        Public Shared Function GetDefaultContext(ByVal iSelectionObject As ISelAttribute, ByVal iParameters As SelVHParameters, ByVal iHierName As String, _
                                                 ByVal iHierVersion As String, ByVal iHierDate As Date, ByVal iDocuObjectId As String) As SelContext
            iSelectionObject.TechName = iParameters.InfoObject
            iSelectionObject.SessionHandle = iParameters.SessionHandle
            Return New SelContext With {.SelectionObject = iSelectionObject, .HierarchyName = iHierName}
        End Function
    End Class

End Namespace
