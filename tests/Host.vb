Imports Microsoft.Office.Interop
Imports Xunit

' Controls share one display, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Does the Office host's part for the tests: documents that hold chain.xsd, and selections in them.
''' </summary>
Friend Module Host
    Friend ReadOnly SchemaPath As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "chain.xsd")
    Friend Const ChainNamespace As String = "urn:chain"

    ''' <summary>An XML map of chain.xsd whose root namespace has the prefix ns1.</summary>
    Friend Function NewMap(ByVal name As String) As Excel.XmlMap
        Dim map As New Excel.XmlMap With {.Name = name}
        map.RootElementNamespace.Prefix = "ns1"
        map.Schemas.Add(New Excel.XmlSchema With {.XML = IO.File.ReadAllText(SchemaPath)})
        Return map
    End Function

    Friend Function NewWorkbook() As Excel.Workbook
        Dim workbook As New Excel.Workbook
        workbook.XmlMaps.Add(NewMap("chain_Map"))
        Return workbook
    End Function

    ''' <summary>A cell mapped in map to an element path such as "/chain/author".</summary>
    Friend Function MappedCell(ByVal map As Excel.XmlMap, ByVal path As String) As Excel.Range
        Dim cell As New Excel.Range
        cell.XPath.Value = path.Replace("/", "/ns1:")
        cell.XPath.Map = map
        Return cell
    End Function

    Friend Function NewDocument() As Word.Document
        Dim document As New Word.Document
        document.XMLSchemaReferences.Add(New Word.XMLSchemaReference With {.NamespaceURI = ChainNamespace, .Location = SchemaPath})
        Return document
    End Function

    ''' <summary>The last node of an element path such as "/chain/author", with its ancestors.</summary>
    Friend Function NewNode(ByVal path As String, Optional ByVal namespaceURI As String = ChainNamespace) As Word.XMLNode
        Dim node As Word.XMLNode = Nothing
        For Each baseName As String In path.Substring(1).Split("/"c)
            node = New Word.XMLNode With {.BaseName = baseName, .NamespaceURI = namespaceURI, .ParentNode = node}
        Next
        Return node
    End Function

    Friend Function NewLabel(ByVal kind As String) As HelpLabel
        If kind = "Excel" Then Return New ExcelHelpLabel(NewWorkbook())
        Return New WordHelpLabel(NewDocument())
    End Function

    ''' <summary>Selects an element path in the label's workbook or document, as the user would.</summary>
    Friend Sub SelectPath(ByVal label As HelpLabel, ByVal path As String)
        If TypeOf label Is ExcelHelpLabel Then
            Dim workbook As Excel.Workbook = CType(label, ExcelHelpLabel).Workbook
            workbook.SelectCell(MappedCell(workbook.XmlMaps(1), path))
        Else
            CType(label, WordHelpLabel).Document.Application.SelectXMLNode(NewNode(path))
        End If
    End Sub

    ''' <summary>What the label shows: its name line and its description.</summary>
    Friend Function Shown(ByVal label As HelpLabel) As String()
        Return {label.Controls("nameLabel").Text, label.Controls("descriptionLabel").Text}
    End Function
End Module
