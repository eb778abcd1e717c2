' Shows schema help for the XML element under the Word selection. Setting Document rebuilds a
' cache of schema parsers, keyed by each attached schema's file location, and then runs the
' selection handler at once so the labels match the current selection. On each XMLSelectionChange,
' the node's namespace picks a schema reference, and its location picks a cached parser. The
' node's root-to-node path then asks for annotation text, optionally falling back to ancestors.
' Any step that finds nothing clears the labels.
Imports Microsoft.Office.Interop

<ComponentModel.DesignTimeVisible(True)> _
<Drawing.ToolboxBitmap(GetType(Windows.Forms.Label))> _
Partial Public Class WordHelpLabel
    Inherits HelpLabel

    Private WithEvents targetDocument As Word.Document
    Private WithEvents application As Word.Application
    ''' <summary>
    ''' Holds only references whose file exists on disk; PopulateSchemas replaces the whole
    ''' dictionary.
    ''' </summary>
    Private documentSchemas As Dictionary(Of String, SchemaParser)

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal targetDocument As Word.Document)
        Me.New()
        Me.Document = targetDocument
    End Sub

    <ComponentModel.Browsable(False)> _
    Public Property Document() As Word.Document
        Get
            Return targetDocument
        End Get
        Set(ByVal value As Word.Document)

            ' Assigned before PopulateSchemas because that method reads targetDocument; a Nothing
            ' document still leaves an empty dictionary for later ContainsKey calls.
            targetDocument = value
            PopulateSchemas()

            If targetDocument IsNot Nothing Then
                Dim xmlNode As Word.XMLNode = Nothing
                Me.application = targetDocument.Application
                ' Selection.XMLNodes is one-based, so item 1 is the first node; with no XML node
                ' selected, Nothing reaches the handler and the labels clear.
                If (Me.application.Selection.XMLNodes.Count > 0) Then
                    xmlNode = Me.application.Selection.XMLNodes(1)
                End If
                ' Direct call fills the labels now instead of waiting for the user's next
                ' selection change.
                application_XMLSelectionChange(Me.application.Selection, Nothing, xmlNode, 0)
            Else
                ' Releasing the WithEvents reference also stops XMLSelectionChange from reaching
                ' the handler.
                Me.application = Nothing
                ClearLabels()
            End If
        End Set
    End Property


    Private Sub application_XMLSelectionChange(ByVal Sel As Word.Selection, ByVal OldXMLNode As Word.XMLNode, ByVal NewXMLNode As Word.XMLNode, ByRef Reason As Integer) _
    Handles application.XMLSelectionChange

        If NewXMLNode Is Nothing Then
            ClearLabels()
            Exit Sub
        End If

        ' Nothing when the namespace has no attached schema or its file could not be loaded.
        Dim schemaParser As SchemaParser = GetNodeSchemaParser(NewXMLNode)
        If (schemaParser Is Nothing) Then
            ClearLabels()
            Exit Sub
        End If

        Me.NameAreaLabel.Text = NewXMLNode.BaseName
        SetAnnotationText(NewXMLNode, schemaParser)
    End Sub


    Private Function GetNodeSchemaParser(ByVal node As Word.XMLNode) As SchemaParser
        Dim schemaLocation As String = GetNodeSchemaLocation(node)
        If String.IsNullOrEmpty(schemaLocation) Then
            Return Nothing
        End If

        ' A miss forces one full rebuild, picking up schemas attached after Document was set; a
        ' location that stays absent rebuilds again on every selection change.
        If Not documentSchemas.ContainsKey(schemaLocation) Then
            PopulateSchemas()
        End If

        If documentSchemas.ContainsKey(schemaLocation) Then
            Return documentSchemas.Item(schemaLocation)
        Else
            Return Nothing
        End If
    End Function


    ''' <summary>
    ''' The Location of the schema attached to the document for the node's namespace, or Nothing
    ''' when none is attached for it.
    ''' </summary>
    Private Function GetNodeSchemaLocation(ByVal node As Word.XMLNode) As String
        ' The first reference with a matching namespace wins.
        For Each xmlSchemaReference As Word.XMLSchemaReference In targetDocument.XMLSchemaReferences
            If xmlSchemaReference.NamespaceURI = node.NamespaceURI Then
                Return xmlSchemaReference.Location
            End If
        Next
        Return Nothing
    End Function


    ''' <summary>
    ''' Recurses to the root using BaseName, so prefixes are dropped: with separator "/", c under b
    ''' under root a gives "/a/b/c".
    ''' </summary>
    Private Function GetNodePath(ByVal xmlNode As Word.XMLNode) As String
        If xmlNode.ParentNode Is Nothing Then
            Return PathSeparator + xmlNode.BaseName
        End If
        Return GetNodePath(xmlNode.ParentNode) + PathSeparator + xmlNode.BaseName
    End Function


    Protected Sub PopulateSchemas()
        Me.documentSchemas = New Dictionary(Of String, SchemaParser)

        If targetDocument Is Nothing Then
            Return
        End If

        For Each xmlSchemaReference As Word.XMLSchemaReference In targetDocument.XMLSchemaReferences
            If IO.File.Exists(xmlSchemaReference.Location) = False Then
                Continue For
            End If

            Using xmlTextReader As New Xml.XmlTextReader(xmlSchemaReference.Location)
                ' XmlSchema.Read with no validation handler throws on an invalid schema, and that
                ' exception leaves the Document setter.
                xmlTextReader.XmlResolver = Nothing
                Dim xmlSchema As Xml.Schema.XmlSchema = Xml.Schema.XmlSchema.Read(xmlTextReader, Nothing)
                Dim schemaParser As New SchemaParser(xmlSchema)
                ' Add throws ArgumentException if two references share a Location.
                Me.documentSchemas.Add(xmlSchemaReference.Location, schemaParser)
            End Using
        Next
    End Sub

    Private Sub SetAnnotationText(ByVal node As Word.XMLNode, ByVal schemaParser As SchemaParser)
        Dim nodeXPath As String = GetNodePath(node)
        Dim annotation As String = GetAnnotationText(nodeXPath, schemaParser)

        If (annotation Is Nothing) Then
            ' Retries with the parent's path, so the nearest annotated ancestor supplies the text
            ' while the name label keeps the selected node's name.
            If UseAncestorAnnotation And Not (node.ParentNode Is Nothing) Then
                SetAnnotationText(node.ParentNode, schemaParser)
                Exit Sub
            End If

            ' Reached when the root is reached or fallback is off and no annotation was found.
            Me.DescriptionAreaLabel.Text = PlaceholderText
        Else
            Me.DescriptionAreaLabel.Text = annotation
        End If
    End Sub


End Class
