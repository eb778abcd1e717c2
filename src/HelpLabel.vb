Imports System.ComponentModel
Imports System.Xml.Schema
Imports System.Xml
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic


<System.ComponentModel.DesignTimeVisible(False)> _
Partial Public MustInherit Class HelpLabel

    ''' <summary>
    ''' Construct a HelpLabel.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub New()
        MyBase.New()

        ' Required by the Windows Form Designer
        InitializeComponent()

        ' Initialize the properties to their defaults.
        Me.PlaceholderText = String.Empty
        ' These start values must match the DefaultValue attributes, otherwise the designer treats
        ' them as changed and serializes them.
        Me.UseAncestorAnnotation = True
        Me.ShowLocationName = True
        Me.AnnotationType = Global.ActionsPaneHelpLabel.AnnotationType.Element

        ' Add the wire-up from the ShowLocationName property to its UI behavior.
        Me.nameLabel.DataBindings.Add("Visible", Me, "ShowLocationName")
        ' The description box follows whatever BackColor the name label has, so only nameLabel
        ' needs styling.
        Me.descriptionLabel.DataBindings.Add("BackColor", Me.nameLabel, "BackColor")

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' The binding finds this event through the Changed naming pattern. Renaming it would stop the
    ''' label from reacting.
    ''' </summary>
    Public Event ShowLocationNameChanged As EventHandler

    ''' <summary>
    ''' Gets and sets the placeholder text that appears in the UserControl when the
    ''' documentation is null or has no text value. 
    ''' </summary>
    ''' <remarks>The PropertyDescriptorAttributes let me set the placeholder text from
    ''' the Actions Pane in Word.
    ''' </remarks>
    <LocalizedCategory("Content", "ActionsPaneHelpLabel.LabelStrings"), _
    Browsable(True), _
    Localizable(True), _
    DefaultValue(""), _
    LocalizedDescription("PlaceholderDescription", _
        "ActionsPaneHelpLabel.LabelStrings")> _
    Public Property PlaceholderText() As String
        Get
            Return placeholder
        End Get
        Set(ByVal value As String)
            placeholder = value
        End Set
    End Property

    ''' <summary>
    ''' Gets and sets the flag that determines whether the Annotation for an ancestor node of 
    ''' the one with no documentation details are used as the documentation. For example,
    ''' if Id has no documentation, Customer's documentation would be displayed.
    ''' </summary>
    ''' <value>Boolean value to determine whether ancestor documentation is used when 
    ''' the object has no documentation. Default value is True.</value>
    ''' <remarks></remarks>
    <LocalizedCategory("Content", "ActionsPaneHelpLabel.LabelStrings"), _
    Browsable(True), _
    DefaultValue(True), _
    LocalizedDescription("UseAncestorAnnotationDescription", _
        "ActionsPaneHelpLabel.LabelStrings")> _
    Public Property UseAncestorAnnotation() As Boolean
        Get
            Return useAncestor
        End Get
        Set(ByVal value As Boolean)
            useAncestor = value
        End Set
    End Property

    ''' <summary>
    ''' Gets and sets the AnnotationType used by the HelpLabel in the document
    ''' AnnotationType.Element identifies annotation for the XML Element.
    ''' Any other value identifies annotation for the type of the XML Element.
    ''' </summary>
    ''' <remarks></remarks>
    <LocalizedCategory("Content", "ActionsPaneHelpLabel.LabelStrings"), _
    Browsable(True), _
    LocalizedDescription("AnnotationTypeDescription", _
        "ActionsPaneHelpLabel.LabelStrings"), _
    DefaultValue(AnnotationType.Element)> _
    Public Property AnnotationType() As Global.ActionsPaneHelpLabel.AnnotationType
        Get
            Return annotationShowType
        End Get
        Set(ByVal value As Global.ActionsPaneHelpLabel.AnnotationType)
            annotationShowType = value
        End Set
    End Property

    ''' <summary>
    ''' Gets and sets whether the HelpLabel displays the location name at the top of the label.
    ''' The ShowLocationNameChanged event is raised when the value changes.
    ''' </summary>
    ''' <remarks></remarks>
    <LocalizedCategory("Content", "ActionsPaneHelpLabel.LabelStrings"), _
    Browsable(True), _
    DefaultValue(True), _
    LocalizedDescription("ShowLocationNameDescription", _
        "ActionsPaneHelpLabel.LabelStrings")> _
    Public Property ShowLocationName() As Boolean
        Get
            Return isLocationNameShown
        End Get
        Set(ByVal value As Boolean)
            isLocationNameShown = value
            ' The event is raised even when the value is unchanged, and the binding simply
            ' re-reads it.
            RaiseEvent ShowLocationNameChanged(Me, EventArgs.Empty)
        End Set
    End Property


    ''' <summary>
    ''' Gets the Label that contains the name of the selected element or attribute
    ''' or the current cell.
    ''' </summary>
    ''' <remarks></remarks>
    <Browsable(False)> _
    Protected ReadOnly Property NameAreaLabel() As System.Windows.Forms.Label
        Get
            Return nameLabel
        End Get
    End Property

    ''' <summary>
    ''' Gets the TextBox control to which the annotation text is bound.
    ''' </summary>
    ''' <remarks></remarks>
    <Browsable(False)> _
    Protected ReadOnly Property DescriptionAreaLabel() As System.Windows.Forms.TextBox
        Get
            Return descriptionLabel
        End Get
    End Property

    Private placeholder As String
    Private useAncestor As Boolean
    Private isLocationNameShown As Boolean
    Private annotationShowType As Global.ActionsPaneHelpLabel.AnnotationType

    ' sets the Text property of both label controls to String.Empty
    Protected Sub ClearLabels()
        Me.DescriptionAreaLabel.Text = String.Empty
        Me.NameAreaLabel.Text = String.Empty
    End Sub

    ' Separates the path parts from each other.
    Protected Const PathSeparator As String = "/"

    ''' <summary>
    ''' Retrieves either the element's annotation or the element type's annotation as a String
    ''' from the parser given a path to the element.
    ''' </summary>
    ''' <param name="path">represents the location of the XPathElement in the schema. When the XPath value,
    ''' i.e. /ab:chain/ab:author, only the non-prefix term can be represented here, i.e. /chain/author.</param>
    ''' <param name="parser">encapsulates access to the documentation of the XmlSchema.</param>
    ''' <returns>String containing the annotated text of the XmlSchema documentation. Returns
    ''' String.Empty if parser or path is Nothing.</returns>
    ''' <remarks></remarks>
    Protected Function GetAnnotationText(ByVal path As String, ByVal parser As SchemaParser) As String
        ' String.Empty is returned rather than Nothing, so SetAnnotationText shows it without
        ' climbing to an ancestor.
        If (path Is Nothing Or parser Is Nothing) Then
            Return String.Empty
        End If

        ' Any AnnotationType other than Element reads the annotation on the element's type
        ' instead.
        If Me.AnnotationType = Global.ActionsPaneHelpLabel.AnnotationType.Element Then
            Return parser.GetElementAnnotation(path)
        Else
            Return parser.GetElementTypeAnnotation(path)
        End If
    End Function

End Class
