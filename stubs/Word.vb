' A plain stand-in for Microsoft Word's interop assembly: Word is a host program and is not here.
' It holds only the members that ActionsPaneHelpLabel uses, plus Application.SelectXMLNode, which
' selects an XML node as the user's click would. Its collections are 1-based, like Word's.
Namespace Word

    Public Class Document
        Public ReadOnly Property Application As New Application
        ' Holds XMLSchemaReference items.
        Public ReadOnly Property XMLSchemaReferences As New Collection
    End Class

    Public Class XMLSchemaReference
        Public Property NamespaceURI As String
        Public Property Location As String
    End Class

    Public Class Application
        Public Event XMLSelectionChange(ByVal Sel As Selection, ByVal OldXMLNode As XMLNode, ByVal NewXMLNode As XMLNode, ByRef Reason As Integer)

        Public ReadOnly Property Selection As New Selection

        ''' <summary>
        ''' Puts the cursor in node (or in no node, for Nothing), as the user's click would, and
        ''' raises XMLSelectionChange.
        ''' </summary>
        Public Sub SelectXMLNode(ByVal node As XMLNode)
            Dim oldNode As XMLNode = Nothing
            If Selection.XMLNodes.Count > 0 Then oldNode = Selection.XMLNodes(1)
            Selection.XMLNodes.Clear()
            If node IsNot Nothing Then Selection.XMLNodes.Add(node)
            RaiseEvent XMLSelectionChange(Selection, oldNode, node, 0)
        End Sub
    End Class

    Public Class Selection
        ' Holds XMLNode items.
        Public ReadOnly Property XMLNodes As New Collection
    End Class

    Public Class XMLNode
        Public Property BaseName As String
        Public Property NamespaceURI As String
        Public Property ParentNode As XMLNode
    End Class

End Namespace
