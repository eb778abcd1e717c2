Imports System.Xml
Imports System.Xml.Schema
Imports System.Threading

''' <summary>
''' This resolves a slash path of unprefixed element names, such as "/chain/author", to a schema
''' element and reads its documentation text.
''' </summary>
Public Class SchemaParser
    ' The schema file for which this SchemaParser instance is configured.
    Private targetSchema As XmlSchema

    ' Separates the path parts from each other.
    Private Const pathSeparator As Char = "/"c

    ''' <summary>
    '''  Configures a SchemaParser instance to parse the annotation text from
    '''  the specified XSD file and makes the XSD file available for parsing.
    ''' </summary>
    ''' <param name="schema">The schema to be parsed to retrieve Annotations.</param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal schema As XmlSchema)
        ' Compiling fills ElementSchemaType, ContentTypeParticle and group-reference particles,
        ' which the lookups below rely on. An invalid schema throws here, and an already compiled
        ' schema is used as it is.
        If Not schema.IsCompiled Then
            Dim schemaSet As New XmlSchemaSet
            schemaSet.Add(schema)
            schemaSet.Compile()
        End If
        targetSchema = schema
    End Sub

    ''' <summary>
    '''  Retrieves the element's annotation as a String from the targetSchema
    '''  given a path to the element. If no element is found at that path, or
    '''  if the annotation is empty, returns Nothing.
    ''' </summary>
    ''' <param name="path">Represents the location of the XPathElement in the schema. When the 
    ''' XPath value, i.e. /ab:chain/ab:author, only the non-prefix term can be 
    ''' represented here, i.e. /chain/author.</param>
    ''' <returns>String containing the annotated text of the XmlSchema documentation</returns>
    ''' <remarks></remarks>
    Friend Function GetElementAnnotation(ByVal path As String) As String
        Dim element As XmlSchemaElement = GetPathElement(path)
        If element Is Nothing Then Return Nothing
        Return GetDocumentation(element.Annotation)
    End Function

    ''' <summary>
    ''' Retrieves the element type's annotation as a String from the targetSchema
    ''' given a path to the element. If no element is found at that path, or
    ''' if the annotation is empty, returns Nothing.
    ''' </summary>
    ''' <param name="path">Represents the location of the XPathElement in the schema. When the 
    ''' XPath value, i.e. /ab:chain/ab:author, only the non-prefix term can be 
    ''' represented here, i.e. /chain/author.</param>
    ''' <returns>String containing the annotated text of the XmlSchema documentation</returns>
    ''' <remarks></remarks>
    Friend Function GetElementTypeAnnotation(ByVal path As String) As String
        Dim element As XmlSchemaElement = GetPathElement(path)
        If element Is Nothing Then Return Nothing
        ' A built-in type carries no annotation, so this then returns Nothing.
        Return GetDocumentation(element.ElementSchemaType.Annotation)
    End Function

    ''' <summary>
    ''' Retrieves the element at the end of the path. If no element is found with
    ''' that path, returns Nothing.
    ''' </summary>
    ''' <param name="path">Represents the location of a schema element. When the 
    ''' XPath value, i.e. /ab:chain/ab:author, only the non-prefix term can be 
    ''' represented here, i.e. /chain/author.</param>
    ''' <returns>XmlSchemaElement at the end of path or Nothing.</returns>
    ''' <remarks></remarks>
    Protected Function GetPathElement(ByVal path As String) As XmlSchemaElement
        ' This branch is taken when the only separator is the leading one. For "/chain",
        ' LastIndexOf is 0 and TrimStart leaves "chain". For "/chain/author", it is 6, giving child
        ' "author" and parent "/chain".
        If path.LastIndexOf(pathSeparator) = 0 Then
            ' The path refers to a top-level element of the schema.
            Return GetSchemaElement(Me.targetSchema.Items, path.TrimStart(pathSeparator))
        Else
            ' Obtain the name of the child to select from parent.
            Dim childName As String = path.Substring(path.LastIndexOf(pathSeparator) + 1)

            ' Obtain a value suitable for the recursive call by removing the
            ' path term at the end of the value.
            Dim parentPath As String = path.Substring(0, path.LastIndexOf(pathSeparator))

            ' Each recursion resolves one segment of the path. A missing ancestor yields Nothing,
            ' and GetChildElement passes that through.
            Dim parentElement As XmlSchemaElement = GetPathElement(parentPath)

            Return GetChildElement(parentElement, childName)
        End If
    End Function

    ''' <summary>
    ''' Retrieves the child element from the parent element. If no child element
    ''' is found with the name, Nothing is returned.
    ''' </summary>
    ''' <param name="parent">XmlSchemaElement from which to retrieve child</param>
    ''' <param name="name">String containing name of child to retrieve</param>
    ''' <returns>XmlSchemaElement that is the child of the parent element or 
    ''' Nothing.</returns>
    ''' <remarks></remarks>
    Private Function GetChildElement(ByVal parent As XmlSchemaElement, _
        ByVal name As String) As XmlSchemaElement

        If parent Is Nothing Then
            Return Nothing
        End If

        ' Simple types have no child elements, so they fall through to Nothing.
        If TypeOf (parent.ElementSchemaType) Is XmlSchemaComplexType Then
            Dim schemaComplexType As XmlSchemaComplexType = CType(parent.ElementSchemaType,  _
                XmlSchemaComplexType)

            ' When the type declares no particle itself, as with one derived by extension, the
            ' compiled ContentTypeParticle holds its effective content.
            If Not schemaComplexType.Particle Is Nothing Then
                Return Me.GetChildElement(schemaComplexType.Particle, name)
            Else
                Return Me.GetChildElement(schemaComplexType.ContentTypeParticle, name)
            End If
        End If

        Return Nothing
    End Function

    Private Function GetChildElement(ByVal particle As XmlSchemaParticle, ByVal name As String) _
        As XmlSchemaElement
        ' Only elements listed directly in the compositor match. GetSchemaElement skips nested
        ' compositors and wildcards.
        If TypeOf particle Is XmlSchemaAll Then
            Dim schemaAll As XmlSchemaAll = CType(particle, XmlSchemaAll)
            Return GetSchemaElement(schemaAll.Items, name)
        ElseIf TypeOf particle Is XmlSchemaChoice Then
            Dim schemaChoice As XmlSchemaChoice = CType(particle, XmlSchemaChoice)
            Return GetSchemaElement(schemaChoice.Items, name)
        ElseIf TypeOf particle Is XmlSchemaSequence Then
            Dim schemaSequence As XmlSchemaSequence = CType(particle, XmlSchemaSequence)

            Return GetSchemaElement(schemaSequence.Items, name)
        ElseIf TypeOf particle Is XmlSchemaGroupRef Then
            Dim schemaGroupRef As XmlSchemaGroupRef = CType(particle, XmlSchemaGroupRef)
            ' After compilation, a group reference exposes the group's own particle, which is then
            ' searched the same way.
            Return GetChildElement(schemaGroupRef.Particle, name)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Retrieves the element from the XmlSchemaObjectCollection that matches 
    ''' the name.
    ''' </summary>
    ''' <param name="schemaObjects">XmlSchemaObjectCollection containing the expected 
    ''' XmlSchemaElement.</param>
    ''' <param name="name">String representing the name of the element</param>
    ''' <returns>XmlSchemaElement representing the desired element or returns Nothing</returns>
    ''' <remarks></remarks>
    Private Function GetSchemaElement( _
    ByVal schemaObjects As XmlSchemaObjectCollection, ByVal name As String) As XmlSchemaElement
        Dim schemaObject As XmlSchemaObject
        Dim childElement As XmlSchemaElement

        For Each schemaObject In schemaObjects

            If Not TypeOf schemaObject Is XmlSchemaElement Then
                Continue For
            Else
                childElement = CType(schemaObject, XmlSchemaElement)
                If childElement.Name = name Then
                    ' The first element with the matching name wins.
                    Return childElement
                ElseIf childElement.RefName.Name = name Then
                    ' A reference has no Name; the global element it refers to holds the
                    ' documentation.
                    Return CType(targetSchema.Elements(childElement.RefName), XmlSchemaElement)
                End If
            End If
        Next

        Return Nothing

    End Function

    ''' <summary>
    ''' Retrieves the documentation text from the specified XmlSchemaAnnotation, preferring
    ''' documentation in the current culture, then in its parent culture, then documentation
    ''' without a language.
    ''' </summary>
    ''' <param name="annotation">XmlSchemaAnnotation containing the documentation to return.
    ''' </param>
    ''' <returns>Nothing or String containing the documentation from the most appropriate 
    ''' XmlSchemaDocumentation type in XmlSchemaAnnotation.</returns>
    ''' <remarks>Hierarchy of documentation selection;
    ''' Language in CurrentCulture, Language in CurrentCulture.Parent, no language,
    ''' and empty string.
    ''' </remarks>
    Protected Shared Function GetDocumentation(ByVal annotation As XmlSchemaAnnotation) As String

        ' Nothing is returned only when the annotation is missing. Otherwise a string comes back,
        ' possibly an empty one.
        If annotation Is Nothing Then
            Return Nothing
        End If

        ' Documentation definitions;
        ' Language attributes exactly matching the current culture.
        Dim currentCultureDocumentation As New System.Text.StringBuilder
        ' Language attributes matching the current culture's parent culture, i.e. culture sans region.
        Dim parentCultureDocumentation As New System.Text.StringBuilder
        ' Documentation with no Language attribute.
        Dim noCultureDocumentation As New System.Text.StringBuilder
        ' Figure out what the most specific language match is;
        ' Because culture information does not have an explicit parent attribute, there is no 
        ' default definition of parent. A designer must agree on the definition of parent 
        ' language.
        Dim currentCulture As Globalization.CultureInfo = Thread.CurrentThread.CurrentCulture

        ' Because the XmlSchemaAnnotation might consist of a collection of
        ' non-XmlSchema entities, examine the collection to find information
        ' appropriate to the current Culture.
        For Each schemaObject As XmlSchemaObject In annotation.Items

            If Not TypeOf schemaObject Is XmlSchemaDocumentation Then
                Continue For
            Else
                Dim documentation As XmlSchemaDocumentation = CType(schemaObject, _
                    XmlSchemaDocumentation)

                Dim documentationString As String = GetDocumentationString(documentation)

                ' Evaluate the Documentation values according to their specificity
                ' for the current Culture.
                If Not documentation.Language Is Nothing Then
                    ' An xml:lang value that .NET does not recognise throws here.
                    Dim schemaLanguage As New System.Globalization.CultureInfo(documentation.Language)
                    ' With culture "en-US", xml:lang "en-US" is an exact match, "en" is a parent
                    ' match, and "fr" is ignored. Several matching entries are joined with no
                    ' separator.
                    If schemaLanguage.Equals(currentCulture) Then
                        ' Exact match. Insert the annotation.
                        currentCultureDocumentation.Append(documentationString)
                    ElseIf schemaLanguage.Equals(currentCulture.Parent) Then
                        ' Parent match. Save the annotation.
                        parentCultureDocumentation.Append(documentationString)
                    End If
                Else
                    ' No language requirements. Save the annotation.
                    noCultureDocumentation.Append(documentationString)
                End If
            End If
        Next

        ' Return the most specific annotation, or no annotation.
        If Not String.IsNullOrEmpty(currentCultureDocumentation.ToString) Then
            Return currentCultureDocumentation.ToString
        ElseIf Not String.IsNullOrEmpty(parentCultureDocumentation.ToString) Then
            Return parentCultureDocumentation.ToString
        Else
            ' This can be an empty string, which callers show as found text rather than climbing
            ' to an ancestor.
            Return noCultureDocumentation.ToString
        End If

    End Function

    ''' <summary>
    ''' Extracts the XmlText items from the XmlSchemaDocumentation's Markup containers
    ''' and appends it to a String.
    ''' </summary>
    ''' <param name="documentation">XmlSchemaDocumentation containing XmlText documentation
    ''' </param>
    ''' <returns>String containing the extracted XmlText values in order of appearance</returns>
    ''' <remarks></remarks>
    Private Shared Function GetDocumentationString(ByVal documentation As XmlSchemaDocumentation) _
        As String
        Dim text As New System.Text.StringBuilder

        ' Look for XmlText items in XmlSchemaDocumentation.Markup.
        For Each markupNode As XmlNode In documentation.Markup
            ' Only text nodes directly in Markup count. Child elements and CDATA sections add
            ' nothing.
            If TypeOf markupNode Is XmlText Then
                Dim nodeText As XmlText = CType(markupNode, XmlText)
                text.Append(nodeText.InnerText)
            End If
        Next

        Return text.ToString
    End Function
End Class
