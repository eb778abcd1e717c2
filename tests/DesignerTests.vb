Imports System.ComponentModel
Imports Xunit

Public Class DesignerTests

    ''' <summary>
    ''' Each row pairs a setting's name with the exact text the property grid shows for it, so any
    ''' change to that wording breaks the row.
    ''' </summary>
    <Theory>
    <InlineData("PlaceholderText", "Specifies the text to be displayed when the schema includes no annotations for the current XML node.")>
    <InlineData("UseAncestorAnnotation", "Use an ancestor element's annotation if the selected XML element does not contain an annotation.")>
    <InlineData("AnnotationType", "If true, the annotation that matches the name of the XML element is displayed in the HelpLabel. If false, the annotation for the type of the XML element is displayed.")>
    <InlineData("ShowLocationName", "Specifies whether the help text is preceded by the location or label name. This property can be set in code to ensure UI consistency.")>
    Public Sub SettingsAreListedUnderContentWithTheirDescriptions(ByVal name As String, ByVal description As String)
        ' The descriptor carries the Category and Description attributes of the public property
        ' with this name; an unknown name returns Nothing, and the next line then throws instead
        ' of failing the assert.
        Dim setting As PropertyDescriptor = TypeDescriptor.GetProperties(GetType(ExcelHelpLabel))(name)
        Assert.Equal("Content", setting.Category)
        Assert.Equal(description, setting.Description)
    End Sub

    <Fact>
    Public Sub AKeyMissingFromTheTableIsShownAsItIs()
        ' A key with no entry in the named resource table is expected to come back as the
        ' description unchanged.
        Assert.Equal("NoSuchKey", New LocalizedDescriptionAttribute("NoSuchKey", "ActionsPaneHelpLabel.LabelStrings").Description)
    End Sub

End Class
