' A plain stand-in for Microsoft Excel's interop assembly: Excel is a host program and is not here.
' It holds only the members that ActionsPaneHelpLabel uses, plus Workbook.SelectCell, which selects
' a cell as the user's click would. Its collections are 1-based, like Excel's.
Namespace Excel

    Public Class Workbook
        Public Event SheetSelectionChange(ByVal Sh As Object, ByVal Target As Range)

        Public Property ActiveSheet As Object
        Public ReadOnly Property Application As New Application
        ' Holds XmlMap items.
        Public ReadOnly Property XmlMaps As New Collection

        ''' <summary>
        ''' Makes Target the active cell, as the user's click would, and raises SheetSelectionChange.
        ''' </summary>
        Public Sub SelectCell(ByVal Target As Range)
            Application.ActiveCell = Target
            RaiseEvent SheetSelectionChange(ActiveSheet, Target)
        End Sub
    End Class

    Public Class Application
        Public Property ActiveCell As Range
    End Class

    Public Class Range
        ' An unmapped cell has an XPath whose Value is Nothing.
        Public ReadOnly Property XPath As New XPath
    End Class

    Public Class XPath
        Public Property Value As String
        Public Property Map As XmlMap
    End Class

    Public Class XmlMap
        Public Property Name As String
        ' Holds XmlSchema items.
        Public ReadOnly Property Schemas As New Collection
        Public ReadOnly Property RootElementNamespace As New XmlNamespace
    End Class

    Public Class XmlNamespace
        Public Property Prefix As String
    End Class

    Public Class XmlSchema
        Public Property XML As String
    End Class

End Namespace
