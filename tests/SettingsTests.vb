Imports System.Globalization
Imports System.Threading
Imports System.Windows.Forms
Imports Xunit

Public Class SettingsTests

    ''' <summary>
    ''' The same expectations run through both the workbook and the document label.
    ''' </summary>
    <Theory, InlineData("Excel"), InlineData("Word")>
    Public Sub OnlyAMissingAnnotationClimbsToTheNearestDocumentedAncestor(ByVal kind As String)
        Using label As HelpLabel = NewLabel(kind)
            label.PlaceholderText = "No help"
            ' The name element is expected to show author's description, the nearest ancestor that
            ' has one.
            SelectPath(label, "/chain/author/name")
            Assert.Equal({"name", "Who wrote the chain."}, Shown(label))

            ' This element is expected to show an empty description, neither the placeholder nor
            ' an ancestor's text.
            SelectPath(label, "/chain/note")
            Assert.Equal({"note", ""}, Shown(label))

            ' With climbing off, the same missing annotation falls back to PlaceholderText.
            label.UseAncestorAnnotation = False
            SelectPath(label, "/chain/author/name")
            Assert.Equal({"name", "No help"}, Shown(label))
        End Using
    End Sub

    <Fact>
    Public Sub TypeAnnotationShowsTheTypesDocumentation()
        Using label As HelpLabel = NewLabel("Excel")
            ' Type makes the label show the documentation of the element's type instead of the
            ' element's own.
            label.AnnotationType = AnnotationType.Type
            SelectPath(label, "/chain/author")
            Assert.Equal({"author", "A person."}, Shown(label))
        End Using
    End Sub

    <Fact>
    Public Sub ShowLocationNameHidesAndShowsTheNameLine()
        Using form As New Form, label As HelpLabel = NewLabel("Excel")
            form.Controls.Add(label)
            ' The form must be shown, because Visible reads False for a control whose parent is
            ' not visible.
            form.Show()
            label.ShowLocationName = False
            Assert.False(label.Controls("nameLabel").Visible)
            label.ShowLocationName = True
            Assert.True(label.Controls("nameLabel").Visible)
        End Using
    End Sub

    <Theory>
    <InlineData("fr-CA", "Bonjour, Canada")>
    <InlineData("fr-FR", "Bonjour")>
    <InlineData("en-US", "Hello")>
    Public Sub DocumentationIsTheCurrentCulturesElseItsParentsElseTheUnmarkedOne(ByVal culture As String, ByVal expected As String)
        ' The culture is restored in Finally, so a failed assert does not leave later tests
        ' running under it.
        Dim saved As CultureInfo = Thread.CurrentThread.CurrentCulture
        Try
            Thread.CurrentThread.CurrentCulture = New CultureInfo(culture)
            Using label As HelpLabel = NewLabel("Excel")
                SelectPath(label, "/chain/greeting")
                ' fr-CA has its own text, fr-FR falls back to its parent fr, and en-US matches
                ' none and gets the unmarked text.
                Assert.Equal(expected, Shown(label)(1))
            End Using
        Finally
            Thread.CurrentThread.CurrentCulture = saved
        End Try
    End Sub

End Class
