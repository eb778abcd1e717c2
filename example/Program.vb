Imports System.Windows.Forms
Imports ActionsPaneHelpLabel
Imports Microsoft.Office.Interop

''' <summary>
''' Does the Office host's part, on the stand-in of stubs/: puts an ExcelHelpLabel and a
''' WordHelpLabel on one window, selects each element path in a workbook and a document that hold
''' the schema, and prints what each label then shows.
''' Usage: Example schema.xsd /root/child ...
''' </summary>
Module Program

    Sub Main(ByVal args As String())
        Dim schemaPath As String = IO.Path.GetFullPath(args(0))
        Dim targetNamespace As String = Xml.Schema.XmlSchema.Read(New Xml.XmlTextReader(schemaPath), Nothing).TargetNamespace

        ' The workbook's XML map holds the schema, its root namespace with the prefix ns1.
        Dim workbook As New Excel.Workbook
        Dim map As New Excel.XmlMap With {.Name = "Map1"}
        map.RootElementNamespace.Prefix = "ns1"
        map.Schemas.Add(New Excel.XmlSchema With {.XML = IO.File.ReadAllText(schemaPath)})
        workbook.XmlMaps.Add(map)

        ' The document has the schema file attached for its target namespace.
        Dim document As New Word.Document
        document.XMLSchemaReferences.Add(New Word.XMLSchemaReference With {.NamespaceURI = targetNamespace, .Location = schemaPath})

        Dim excelLabel As New ExcelHelpLabel(workbook) With {.Dock = DockStyle.Left}
        Dim wordLabel As New WordHelpLabel(document) With {.Dock = DockStyle.Fill}
        Dim window As New Form With {.Text = "ActionsPaneHelpLabel example"}
        window.Controls.AddRange({wordLabel, excelLabel})
        window.Show()

        For Each path As String In args.Skip(1)
            Dim cell As New Excel.Range
            cell.XPath.Value = path.Replace("/", "/ns1:")
            cell.XPath.Map = map
            workbook.SelectCell(cell)

            Dim node As Word.XMLNode = Nothing
            For Each baseName As String In path.Substring(1).Split("/"c)
                node = New Word.XMLNode With {.BaseName = baseName, .NamespaceURI = targetNamespace, .ParentNode = node}
            Next
            document.Application.SelectXMLNode(node)

            PrintShown("Excel", excelLabel)
            PrintShown("Word", wordLabel)
        Next

        Application.Run(window)
    End Sub

    Private Sub PrintShown(ByVal host As String, ByVal label As HelpLabel)
        Console.WriteLine("{0} {1}: {2}", host, label.Controls("nameLabel").Text, label.Controls("descriptionLabel").Text)
    End Sub

End Module
