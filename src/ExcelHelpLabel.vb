Imports System.ComponentModel
Imports System.Xml.Schema
Imports System.Xml
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic
Imports System.Collections.Generic

<System.ComponentModel.DesignTimeVisible(True), _
    System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.Label))> _
Partial Public Class ExcelHelpLabel

    ''' <summary>
    ''' WithEvents means assigning a new workbook unhooks the previous one's SheetSelectionChange
    ''' handler, and assigning Nothing stops events altogether.
    ''' </summary>
    Private WithEvents targetWorkbook As Microsoft.Office.Interop.Excel.Workbook
    Private workbookSchemas As Dictionary(Of String, SchemaParser)

    ' Separates a namespace prefix from the element name.
    Private Const prefixSeparator As Char = ":"c

    ''' <summary>
    ''' Initializes a new ExcelHelpLabel.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.new()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' Initializes a new ExcelHelpLabel associated with a specific workbook.
    ''' </summary>
    ''' <param name="newWorkbook">The workbook to which to listen for SelectionChanged events.
    ''' </param>
    ''' <remarks></remarks>
    Public Sub New(ByVal newWorkbook As Microsoft.Office.Interop.Excel.Workbook)
        ' Chaining to the parameterless constructor makes sure InitializeComponent runs before the
        ' workbook is assigned.
        Me.new()

        Me.Workbook = newWorkbook
    End Sub


    ''' <summary>
    ''' The workbook to which to listen for SelectionChanged events.
    ''' </summary>
    ''' <remarks></remarks>
    <Browsable(False)> _
    Public Property Workbook() As Microsoft.Office.Interop.Excel.Workbook
        Get
            Return targetWorkbook
        End Get
        Set(ByVal Value As Microsoft.Office.Interop.Excel.Workbook)
            targetWorkbook = Value
            ' Schemas must be loaded before the selection handler below runs, because that handler
            ' looks parsers up by map name.
            Me.PopulateSchemas()

            ' If the set value is not null, update the displayed cell.
            ' If it is null, ensure that the displayed text empty.
            If Not targetWorkbook Is Nothing Then
                ' Note that the operand of the method,
                ' Sh, is not necessarily a worksheet. Hence any call to the
                ' SelectionChange object must account for this possibility.
                targetWorkbook_SheetSelectionChange(targetWorkbook.ActiveSheet, _
                    targetWorkbook.Application.ActiveCell)
            Else
                Me.ClearLabels()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Populates the labels according to the shape of the selected XPath element.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub targetWorkbook_SheetSelectionChange(ByVal Sh As Object, ByVal Target _
                                                    As Microsoft.Office.Interop.Excel.Range) _
                                                    Handles targetWorkbook.SheetSelectionChange
        ' Ensure that the selection in the workbook includes an XPath element
        ' with a schema. If not, clear the labels and exit.
        Try
            ' Reading XPath fails when Target is Nothing, as when no cell is active. The Catch
            ' treats any such failure the same as an unmapped cell.
            If Target.XPath.Value Is Nothing Then
                Me.ClearLabels()
                Return
            End If
        Catch
            Me.ClearLabels()
            Return
        End Try

        Dim parser As SchemaParser = Me.GetXPathSchemaParser(Target.XPath)

        ' Nothing here means the map still has no parser, even after GetXPathSchemaParser reloaded
        ' every map.
        If parser Is Nothing Then
            Me.ClearLabels()
            Return
        End If

        ' Get the path to the element and strip the root element's prefix, since it isn't in the schema.
        Dim sPath As String = Target.XPath.Value.Replace(Target.XPath.Map.RootElementNamespace.Prefix + prefixSeparator, String.Empty)

        ' Set the path to the element.
        NameAreaLabel.Text = sPath.Substring(sPath.LastIndexOf(PathSeparator) + 1)

        ' Set the Annotation for the current element.
        ' SetAnnotationText is a recursive method that inserts either
        ' the element's element annotation or the element type's complexType
        ' annotation into the Annotation text box. (It inserts the ancestor's
        ' text instead if the current element has no annotation, and 
        ' UseAncestorAnnotation is true.)
        SetAnnotationText(sPath, parser)

    End Sub

    ''' <summary>
    ''' Store the schemas from the XML maps currently in scope in the solution in a
    ''' Dictionary.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub PopulateSchemas()
        ' The dictionary is rebuilt from scratch on every call. Parsers for removed maps are
        ' dropped, and every map's schema is read and compiled again.
        workbookSchemas = New Dictionary(Of String, SchemaParser)

        ' With no workbook, an empty dictionary is still left in place, so later ContainsKey calls
        ' never run on Nothing.
        If targetWorkbook Is Nothing Then
            Return
        End If

        ' Because XML maps in Excel workbooks are indexed starting from 1,
        ' start the For loop at 1 instead of 0.
        For intMapIndex As Integer = 1 To targetWorkbook.XmlMaps.Count
            Dim map As Microsoft.Office.Interop.Excel.XmlMap = targetWorkbook.XmlMaps(intMapIndex)

            Dim parser As SchemaParser

            ' A map with no schema gets no parser, so its cells clear the labels.
            If map.Schemas.Count = 0 Then
                Continue For
            End If

            ' Only the first schema of each map is read. Schemas is 1-based, like XmlMaps.
            Dim textReader As New IO.StringReader(map.Schemas(1).XML)
            ' With no validation handler, a schema read error throws out of this loop and the
            ' remaining maps are not loaded.
            Dim schema As System.Xml.Schema.XmlSchema = System.Xml.Schema.XmlSchema.Read(textReader, Nothing)

            parser = New SchemaParser(schema)

            ' Add throws if two maps share a name.
            workbookSchemas.Add(map.Name, parser)
        Next
    End Sub

    ''' <summary>
    ''' Retrieve the schema relevant to a particular table.
    ''' </summary>
    ''' <param name="xPath">The XPath from which to determine the schema.
    ''' </param>
    ''' <returns>The relevant SchemaParser or Nothing.</returns>
    ''' <remarks></remarks>
    Private Function GetXPathSchemaParser(ByVal xPath As Microsoft.Office.Interop.Excel.XPath) _
        As SchemaParser
        ' If the relevant schema doesn't exist yet, create it.
        If Not workbookSchemas.ContainsKey(xPath.Map.Name) Then
            ' A miss reloads every map, which picks up maps added after Workbook was set.
            PopulateSchemas()
        End If

        If workbookSchemas.ContainsKey(xPath.Map.Name) Then
            Return workbookSchemas(xPath.Map.Name)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Retrieves the annotation text from the specified XML Schema using the Parser and sets it
    ''' to the View.Annotation's Text value. If no documentation exists on the current object and 
    ''' the useAncestor flag is set, checks all of its direct ancestors until an XMLElement with
    ''' documentation is found.
    ''' </summary>
    ''' <param name="path">represents the location of the XPathElement in the schema. When the XPath value,
    ''' i.e. /ab:chain/ab:author, only the non-prefix term can be represented here, i.e. /chain/author.</param>
    ''' <param name="parser">encapsulates access to the XmlSchema documentation.</param>
    ''' <remarks></remarks>
    Private Sub SetAnnotationText(ByVal path As String, ByVal parser As SchemaParser)
        ' The path arrives without the root prefix. For example, "/ab:chain/ab:author" becomes
        ' "/chain/author".
        Dim text As String = Me.GetAnnotationText(path, parser)

        If text Is Nothing Then
            ' Each call climbs one segment, so "/chain/author" becomes "/chain". The climb stops
            ' at "/chain" because its only separator is at index 0. Only Nothing triggers a climb;
            ' an empty string is shown as it is.
            If Me.UseAncestorAnnotation And path.LastIndexOf(PathSeparator) > 0 Then
                SetAnnotationText(path.Substring(0, path.LastIndexOf(PathSeparator)), parser)
            Else
                DescriptionAreaLabel.Text = PlaceholderText
            End If
        Else
            DescriptionAreaLabel.Text = text
        End If
    End Sub


End Class
