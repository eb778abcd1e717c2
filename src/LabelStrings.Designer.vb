Option Strict On
Option Explicit On

Imports System


'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
Friend Module LabelStrings
    
    Private _resMgr As Global.System.Resources.ResourceManager
    
    Private _resCulture As Global.System.Globalization.CultureInfo
    
    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(_resMgr, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("ActionsPaneHelpLabel.LabelStrings", GetType(LabelStrings).Assembly)
                _resMgr = temp
            End If
            Return _resMgr
        End Get
    End Property
    
    '''<summary>
    '''  Overrides the current thread's CurrentUICulture property for all
    '''  resource lookups using this strongly typed resource class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return _resCulture
        End Get
        Set
            _resCulture = value
        End Set
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to If true, the annotation that matches the name of the XML element is displayed in the HelpLabel. If false, the annotation for the type of the XML element is displayed..
    '''</summary>
    Public ReadOnly Property AnnotationTypeDescription() As String
        Get
            Return ResourceManager.GetString("AnnotationTypeDescription", _resCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to The selected XPath refers to a child element that is not found in the schema..
    '''</summary>
    Public ReadOnly Property ChildElementNotFound() As String
        Get
            Return ResourceManager.GetString("ChildElementNotFound", _resCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Content.
    '''</summary>
    Public ReadOnly Property Content() As String
        Get
            Return ResourceManager.GetString("Content", _resCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Specifies the text to be displayed when the schema includes no annotations for the current XML node..
    '''</summary>
    Public ReadOnly Property PlaceholderDescription() As String
        Get
            Return ResourceManager.GetString("PlaceholderDescription", _resCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to The schema for the current element is not connected to the document, and the application cannot read the annotations..
    '''</summary>
    Public ReadOnly Property SchemaNotInstalled() As String
        Get
            Return ResourceManager.GetString("SchemaNotInstalled", _resCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Specifies whether the help text is preceded by the location or label name. This property can be set in code to ensure UI consistency..
    '''</summary>
    Public ReadOnly Property ShowLocationNameDescription() As String
        Get
            Return ResourceManager.GetString("ShowLocationNameDescription", _resCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Use an ancestor element&apos;s annotation if the selected XML element does not contain an annotation..
    '''</summary>
    Public ReadOnly Property UseAncestorAnnotationDescription() As String
        Get
            Return ResourceManager.GetString("UseAncestorAnnotationDescription", _resCulture)
        End Get
    End Property
End Module
