Imports System.ComponentModel
Imports System.Reflection
Imports System.Resources

''' <summary>
''' Defines methods for using localized values in the Description attribute values
''' in a manner designed to be transparent to the developer in the Properties control,
''' by retrieving the localized value of the keyword in the specified resource table and assembly.
''' </summary>
''' <remarks></remarks>
<AttributeUsage(AttributeTargets.Property, AllowMultiple:=False, inherited:=True)> _
Public NotInheritable Class LocalizedDescriptionAttribute
    Inherits System.ComponentModel.DescriptionAttribute

    Private resourceTable As String

    ''' <summary>
    ''' Constructs a LocalizedDescriptionAttribute instance using No resource table.
    ''' Use the overloaded constructor method to set a resource table.
    ''' </summary>
    ''' <param name="description">String containing the resource key in the specified
    ''' table</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal description As String)
        ' The key is stored as DescriptionValue, and the Description override resolves it on every
        ' read.
        MyBase.new(description)
        resourceTable = String.Empty
    End Sub

    ''' <summary>
    ''' Constructs a LocalizedDescriptionAttribute instance using
    ''' the current assembly and the specified resource table.
    ''' </summary>
    ''' <param name="description">String containing the resource key in the specified
    ''' table</param>
    ''' <param name="table">String containing the resource table. Set value to
    ''' String.Empty to use the default resource table.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal description As String, ByVal table As String)
        ' Chaining sets the key first, then replaces the empty table with the given one.
        Me.new(description)
        Me.resourceTable = table
    End Sub

    ''' <summary>
    ''' Gets or sets the resource table from which to retrieve the localized 
    ''' resource.
    ''' </summary>
    ''' <value>String containing resource table containing the resource key 
    ''' or String.Empty if no resource table is specified.</value>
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
    ''' <returns>String containing the localized resource value from the table.</returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property Description() As String
        Get
            ' A new ResourceManager is built on each read, with nothing cached. The table is
            ' looked up in this assembly, not the caller's.
            Dim resMan As ResourceManager = New ResourceManager( _
                resourceTable, Assembly.GetExecutingAssembly())

            Try
                ' GetString gives Nothing when the key is not in the resource table.
                Return If(resMan.GetString(DescriptionValue), Me.DescriptionValue)
            Catch excep As InvalidOperationException
                ' The value under the key is not a string.
                Return Me.DescriptionValue
            Catch excep As MissingManifestResourceException
                ' No resource table found.
                Return Me.DescriptionValue
            End Try

        End Get
    End Property
End Class
