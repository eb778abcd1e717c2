Imports System.ComponentModel
Imports System.Reflection
Imports System.Resources

''' <summary>
''' Defines methods for using localized values in the Category attribute values
''' in a manner designed to be transparent to the developer in the Properties control,
''' by retrieving the localized value of the keyword in the specified resource table and assembly.
''' </summary>
''' <remarks></remarks>
<AttributeUsage(AttributeTargets.Property, AllowMultiple:=False, inherited:=True)> _
Public NotInheritable Class LocalizedCategoryAttribute
    Inherits System.ComponentModel.CategoryAttribute

    Private resourceTable As String

    ''' <summary>
    ''' Constructs a LocalizedCategoryAttribute instance using the current executing 
    ''' assembly and No resource table for its Category resource.
    ''' Use the overloaded constructor method to set a resource table.
    ''' </summary>
    ''' <param name="key">String containing the resource key in the specified
    ''' table</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal key As String)
        ' The key becomes the category value. CategoryAttribute localizes it through
        ' GetLocalizedString when Category is first read, and keeps the key itself if that returns
        ' Nothing.
        MyBase.New(key)
        resourceTable = String.Empty
    End Sub

    ''' <summary>
    ''' Constructs a LocalizedCategoryAttribute instance using
    ''' the current assembly and the specified resource table.
    ''' </summary>
    ''' <param name="key">String containing the resource key in the specified
    ''' table</param>
    ''' <param name="table">String containing the resource table. Set value to
    ''' String.Empty to use the default resource table.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal key As String, ByVal table As String)
        ' Chaining sets the key first, then replaces the empty table with the given one.
        Me.new(key)
        Me.resourceTable = table
    End Sub

    ''' <summary>
    ''' Gets or sets the resource table from which to retrieve the localized 
    ''' resource.
    ''' </summary>
    ''' <value>String containing resource table containing the resource key 
    ''' in the calling assembly or String.Empty if no resource table is 
    ''' specified.</value>
    ''' <returns>String containing resource table containing the resource key 
    ''' in the calling assembly or String.Empty if no resource table is 
    ''' specified.</returns>
    ''' <remarks></remarks>
    Public Property Table() As String
        Get
            Return Me.resourceTable
        End Get
        Set(ByVal value As String)
            Me.resourceTable = value
        End Set
    End Property


    ''' <summary>
    ''' Retrieves the specified resource key from the resource table in the calling assembly.
    ''' Returns the key itself if either no resource table or resource key is found.
    ''' </summary>
    ''' <param name="value">String containing the resource key in the specified
    ''' table to be retrieved.</param>
    ''' <returns>String containing the localized resource value from the table.</returns>
    ''' <remarks></remarks>
    Protected Overrides Function GetLocalizedString(ByVal value As String) As String

        ' Attempt to retrieve the resource key and value from the resource table.
        Dim resMan As ResourceManager = New ResourceManager( _
            Me.resourceTable, Assembly.GetExecutingAssembly())

        ' GetExecutingAssembly is this assembly, so the table must be embedded here and not in the
        ' assembly using the attribute.
        Try
            Return resMan.GetString(value)
        Catch ex As InvalidOperationException
            ' When the table cannot be found, the base class resolves the value, which covers its
            ' standard category names.
            Return MyBase.GetLocalizedString(value)
        Catch ex As System.Resources.MissingManifestResourceException
            Return MyBase.GetLocalizedString(value)
        End Try

    End Function

End Class
