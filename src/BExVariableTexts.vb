' Supplies the captions and messages of the variable screen as shared read-only properties. Each
' getter calls BExTextPool.BWTextReport with the group "RSR_BEXANALYZER_TEXT", an entry number
' written as a string, an English literal and an argument array. The array is empty except in the
' two messages that take a variant name. No field is kept, so every read repeats the call and
' properties can be read in any order without setup. BExTechTextDisplay reads Text, Key,
' TextAndKey and KeyAndText to label its display-mode menu.
Imports com.sap.bi.et.Communication

''' <summary>
''' The class is NotInheritable and holds only Shared members, so callers use it by name without
''' creating an instance. A new text is added as another property of the same shape with its own
''' entry number.
''' </summary>
Friend NotInheritable Class BExVariableTexts

    ''' <summary>
    ''' Every parameterless property here passes New String() {}, so no values go to BWTextReport
    ''' beyond the group, number and literal.
    ''' </summary>
    Friend Shared ReadOnly Property AvailableVariants() As String
        Get
            ' The number string "117" selects the entry for this property. Two properties given
            ' the same number would ask for the same entry, so each number appears only once in
            ' this class.
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "117", _
                         "Available Variants", New String() {})
        End Get
    End Property

    Friend Shared ReadOnly Property PersonalizeVariables() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "118", _
                        "Personalize Variables ...", New String() {})
        End Get
    End Property

    ''' <summary>
    ''' Ok, Check, Cancel and Help use entries "119" and "123" to "125". Like every property here,
    ''' they run the lookup again on each access rather than caching a result.
    ''' </summary>
    Friend Shared ReadOnly Property Ok() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "119", _
                        "OK", New String() {})
        End Get
    End Property

    Friend Shared ReadOnly Property AvailableVariables() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "120", _
                          "Available Variables", New String() {})
        End Get

    End Property

    Friend Shared ReadOnly Property PersonalizedVariables() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "121", _
                         "Personalized Variables", New String() {})
        End Get

    End Property

    Friend Shared ReadOnly Property ModifySelections() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "122", _
                         "Modify Selections ...", New String() {})
        End Get

    End Property

    Friend Shared ReadOnly Property Check() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "123", _
                         "Check", New String() {})
        End Get

    End Property

    Friend Shared ReadOnly Property Cancel() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "124", _
                         "Cancel", New String() {})
        End Get

    End Property

    Friend Shared ReadOnly Property Help() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "125", _
                         "Help", New String() {})
        End Get

    End Property

    Friend Shared ReadOnly Property StartWithTheseValuesNextTime() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "126", _
                          "Start With These Values Next Time", New String() {})
        End Get

    End Property

    Friend Shared ReadOnly Property DeleteVariant() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "127", _
                          "Delete Variant", New String() {})
        End Get

    End Property

    Friend Shared ReadOnly Property SaveVariant() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "128", _
                         "Save Variant", New String() {})
        End Get

    End Property

    ''' <summary>
    ''' These two texts speak of moving a variable between the collections whose headings come from
    ''' AvailableVariables and PersonalizedVariables above.
    ''' </summary>
    Friend Shared ReadOnly Property MovePersonalizedVariableToAvailableVariableCollection() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "129", _
                          "Move Personalized Variable to Available Variable Collection", New String() {})
        End Get

    End Property

    Friend Shared ReadOnly Property MoveSelectedVariableToPersonalizedVariableCollection() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "130", _
                          "Move Selected Variable to Personalized Variable Collection", New String() {})
        End Get

    End Property

    Friend Shared ReadOnly Property YouCanPersonalizeSingleVariablesWithASpecificSelection() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "131", _
                          "You can Personalize Single Variables With a Specific Selection", New String() {})
        End Get
    End Property

    Friend Shared ReadOnly Property PersonalizedVariablesDoNotAppearOnAnyVariableScreensAnymore() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "132", _
                          "Personalized Variables do not Appear on any Variable Screens Anymore", New String() {})
        End Get

    End Property

    Friend Shared ReadOnly Property SelectValuesForVariables() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "133", _
                         "Select Values for Variables", New String() {})
        End Get

    End Property

    Friend Shared ReadOnly Property Selections() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "134", _
                        "Selections", New String() {})

        End Get

    End Property

    Friend Shared ReadOnly Property Description() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "135", _
                         "Description", New String() {})
        End Get

    End Property

    Friend Shared ReadOnly Property TechnicalName() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "136", _
                        "Technical Name", New String() {})
        End Get

    End Property

    Friend Shared ReadOnly Property DoNotDisplayTechnicalNames() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "137", _
                         "Do Not Display Technical Names", New String() {})
        End Get

    End Property

    Friend Shared ReadOnly Property DisplayTechnicalNamesAndDescriptions() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "138", _
                        "Display Technical Names and Desciptions", New String() {})
        End Get

    End Property

    Friend Shared ReadOnly Property TheListOfVariantsForTheUser() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "139", _
                          "The List of Variants for the User", New String() {})
        End Get

    End Property

    ''' <summary>
    ''' Here the property name spells out the whole English sentence. If the literal is reworded,
    ''' the name no longer matches it unless it is renamed as well.
    ''' </summary>
    Friend Shared ReadOnly Property IfThisIsCheckedWhenOkIsPressedThenTheValuesAreTakenAsTheDefaultVariantsForTheUser() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "140", _
                         "If this is Checked When OK is Pressed Then the Values are Taken as the Default Variants for the User", New String() {})
        End Get

    End Property

    Friend Shared ReadOnly Property ShowPersonalizedVariablesInVariableScreen() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "141", _
                         "Show Personalized Variables in Variable Screen", New String() {})
        End Get

    End Property

    ''' <summary>
    ''' The brackets are needed because Default is a Visual Basic keyword. Callers may write
    ''' BExVariableTexts.Default after the dot or BExVariableTexts.[Default].
    ''' </summary>
    Friend Shared ReadOnly Property [Default]() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "142", _
                         "Default", New String() {})
        End Get

    End Property

    ''' <summary>
    ''' Key, Text, TextAndKey and KeyAndText label the menu items for DisplayMode.Key, Text, TextKey
    ''' and KeyText in BExTechTextDisplay. That menu copies these strings once, in InitDisplayMenu,
    ''' so a later change in the returned text does not reach menu items already built.
    ''' </summary>
    Friend Shared ReadOnly Property Key() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "143", _
                          "Key", New String() {})
        End Get

    End Property

    Friend Shared ReadOnly Property Text() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "144", _
                        "Text", New String() {})
        End Get

    End Property

    ''' <summary>
    ''' The literal "Text [Key]" shows the combined layout with the description first and the
    ''' technical name in brackets. KeyAndText below uses the reverse order, "Key [Text]".
    ''' </summary>
    Friend Shared ReadOnly Property TextAndKey() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "145", _
                        "Text [Key]", New String() {})
        End Get

    End Property

    Friend Shared ReadOnly Property KeyAndText() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "146", _
                         "Key [Text]", New String() {})
        End Get

    End Property

    Friend Shared ReadOnly Property Type() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "147", _
                         "Type", New String() {})
        End Get

    End Property

    Friend Shared ReadOnly Property MessageClass() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "148", _
                         "Message Class", New String() {})
        End Get

    End Property

    Friend Shared ReadOnly Property MessageNumber() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "149", _
                         "Message Number", New String() {})
        End Get

    End Property

    Friend Shared ReadOnly Property CheckErrors() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "150", _
                         "Check Errors", New String() {})
        End Get

    End Property

    Friend Shared ReadOnly Property VariableValueErrors() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "151", _
                         "Variable Value Errors", New String() {})
        End Get

    End Property


    Friend Shared ReadOnly Property Name() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "152", _
                         "Name", New String() {})
        End Get

    End Property

    Friend Shared ReadOnly Property SaveAsNewVariant() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "153", _
                        "Save as New Variant...", New String() {})
        End Get

    End Property

    Friend Shared ReadOnly Property OverwriteExistingVariant() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "154", _
                         "Overwrite Existing Variant", New String() {})
        End Get

    End Property

    ''' <summary>
    ''' Unlike the parameterless properties, this one takes the variant name and uses it twice. It
    ''' is concatenated into the English literal and passed as the only element of the argument
    ''' array. For iVariantName "Q1", the literal becomes "Do you want to delete the variant 'Q1'?"
    ''' and the array is {"Q1"}. A Nothing name concatenates as an empty string, giving "...variant
    ''' ''?", while the array then holds Nothing.
    ''' </summary>
    Friend Shared ReadOnly Property DoYouWantToDeleteV1Variant(ByVal iVariantName As String) As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "155", _
                          "Do you want to delete the variant '" + iVariantName + "'?", _
                                 New String() {iVariantName})
        End Get

    End Property

    ''' <summary>
    ''' Built the same way as the delete prompt. For "Q1" the literal is "Variant 'Q1' already
    ''' exists. ", including the trailing space from the source literal, and the arguments are
    ''' {"Q1"}.
    ''' </summary>
    Friend Shared ReadOnly Property VariantAlreadyExists(ByVal iVariantName As String) As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "160", _
                                           "Variant '" + iVariantName + "' already exists. ", _
                                                  New String() {iVariantName})
        End Get
    End Property

    ''' <summary>
    ''' This question carries no variant name and passes an empty array. Only VariantAlreadyExists
    ''' and DoYouWantToDeleteV1Variant take a name.
    ''' </summary>
    Friend Shared ReadOnly Property DoYouWanttoOverwriteThisVariantWithTheCurrentSettings() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "161", _
             "Do you want to overwrite this variant with the current settings?", New String() {})
        End Get
    End Property

    Friend Shared ReadOnly Property Properties() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "162", _
             "Properties...", New String() {})
        End Get
    End Property

    ''' <summary>
    ''' DisplayKeyText, entry "163", ends the run of consecutive numbers that starts at "117";
    ''' between "155" and "160" the run has a gap.
    ''' </summary>
    Friend Shared ReadOnly Property DisplayKeyText() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "163", _
             "Display Key/Text", New String() {})
        End Get
    End Property

    ''' <summary>
    ''' CommonVariables uses entry "184" instead of continuing after "163". A new property's number
    ''' is chosen by the entry it has to read, not by its position in this class.
    ''' </summary>
    Friend Shared ReadOnly Property CommonVariables() As String
        Get
            Return BExTextPool.BWTextReport("RSR_BEXANALYZER_TEXT", "184", _
             "Common Variables", New String() {})
        End Get
    End Property

End Class
