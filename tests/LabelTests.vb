Imports Microsoft.Office.Interop
Imports Xunit

Public Class ExcelHelpLabelTests

    <Fact>
    Public Sub SelectingAMappedCellShowsItsElementAndDocumentation()
        Dim workbook As Excel.Workbook = NewWorkbook()
        ' The cell is selected before the label exists, so no event reaches it; the label is
        ' expected to read the workbook's already active cell when it is built.
        workbook.SelectCell(MappedCell(workbook.XmlMaps(1), "/chain"))
        Using label As New ExcelHelpLabel(workbook)
            Assert.Equal({"chain", "A chain of letters."}, Shown(label))
            ' MappedCell prefixes each step, so "/chain/author" becomes "/ns1:chain/ns1:author".
            workbook.SelectCell(MappedCell(workbook.XmlMaps(1), "/chain/author"))
            Assert.Equal({"author", "Who wrote the chain."}, Shown(label))
            workbook.SelectCell(MappedCell(workbook.XmlMaps(1), "/chain/copies"))
            Assert.Equal({"copies", "How many copies to send."}, Shown(label))
        End Using
    End Sub

    <Fact>
    Public Sub CellsWithoutASchemaClearAndLaterMapsAreFound()
        Dim workbook As Excel.Workbook = NewWorkbook()
        Using label As New ExcelHelpLabel(workbook)
            ' This map is added after the label was built, so finding it shows that maps are
            ' looked up at selection time and not kept from construction.
            Dim lateMap As Excel.XmlMap = NewMap("late_Map")
            workbook.XmlMaps.Add(lateMap)
            workbook.SelectCell(MappedCell(lateMap, "/chain"))
            Assert.Equal({"chain", "A chain of letters."}, Shown(label))

            ' A new Range has an XPath whose Value is Nothing, which is an unmapped cell.
            workbook.SelectCell(New Excel.Range)
            Assert.Equal({"", ""}, Shown(label))

            ' Showing "/chain" first means the blank result below is a clear and not a leftover.
            SelectPath(label, "/chain")
            ' This map holds no schemas, so its mapped cell has no documentation to show.
            Dim emptyMap As New Excel.XmlMap With {.Name = "empty_Map"}
            workbook.XmlMaps.Add(emptyMap)
            workbook.SelectCell(MappedCell(emptyMap, "/chain"))
            Assert.Equal({"", ""}, Shown(label))

            SelectPath(label, "/chain")
            ' A Nothing target also makes the active cell Nothing.
            workbook.SelectCell(Nothing)
            Assert.Equal({"", ""}, Shown(label))
        End Using
    End Sub

End Class

Public Class WordHelpLabelTests

    <Fact>
    Public Sub SelectingAnXmlNodeShowsItsNameAndDocumentation()
        Dim document As Word.Document = NewDocument()
        ' As with Excel, the node is selected before the label exists and must be read when the
        ' label is built.
        document.Application.SelectXMLNode(NewNode("/chain"))
        Using label As New WordHelpLabel(document)
            Assert.Equal({"chain", "A chain of letters."}, Shown(label))
            document.Application.SelectXMLNode(NewNode("/chain/author"))
            Assert.Equal({"author", "Who wrote the chain."}, Shown(label))
        End Using
    End Sub

    <Fact>
    Public Sub NodesWithoutAnAttachedSchemaFileClear()
        Dim document As Word.Document = NewDocument()
        ' This reference names a file that does not exist.
        document.XMLSchemaReferences.Add(New Word.XMLSchemaReference With {.NamespaceURI = "urn:gone", .Location = SchemaPath + ".gone"})
        Using label As New WordHelpLabel(document)
            ' "urn:none" has no reference at all, and "urn:gone" has one with a missing file; each
            ' pass first selects "/chain" in urn:chain so the blank is a clear.
            For Each namespaceURI As String In {"urn:none", "urn:gone"}
                SelectPath(label, "/chain")
                document.Application.SelectXMLNode(NewNode("/chain", namespaceURI))
                Assert.Equal({"", ""}, Shown(label))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub DetachingTheDocumentClearsAndStopsListening()
        Dim document As Word.Document = NewDocument()
        Using label As New WordHelpLabel(document)
            SelectPath(label, "/chain")
            ' Detaching is expected to clear the label at once, and the later selection must not
            ' refill it.
            label.Document = Nothing
            Assert.Equal({"", ""}, Shown(label))

            document.Application.SelectXMLNode(NewNode("/chain"))
            Assert.Equal({"", ""}, Shown(label))
        End Using
    End Sub

End Class
