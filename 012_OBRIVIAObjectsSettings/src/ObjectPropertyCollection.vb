''' <summary>
''' Collection of Props for an ObjectDef
''' </summary>
<Serializable()> _
Public Class ObjectPropertyCollection
    Inherits Utilities.General.ClassCollection(Of ObjectProperty)

    Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub


#Region "Constructors"

    ''' <summary>
    ''' Initializes an instance of this class
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Adds a Prop to the collection if it was not there before
    ''' </summary>
    ''' <param name="aObjectProperty">Prop to be added</param>
    ''' <returns>True if added or already there, False on error</returns>
    Public Overloads Function Add(aObjectProperty As ObjectProperty) As Boolean

        Try

            ' Entries are keyed by Name. A second property with a name already present is not
            ' stored, yet the call still returns True and the first one stays. A Nothing
            ' argument returns False.
            If Not Contains(aObjectProperty.Name) Then

                MyBase.Add(aObjectProperty.Name, aObjectProperty)

            End If
            Return True

        Catch ex As Exception

            Return False

        End Try

    End Function

    ''' <summary>
    ''' Removes a prop from the collection (True even if it does not exist)
    ''' </summary>
    ''' <param name="aObjectProperty">Prop to be removed</param>
    ''' <returns>True if no error, False on error</returns>
    Public Overloads Function Remove(aObjectProperty As ObjectProperty) As Boolean

        Try

            ' Removes by the argument's Name, so whichever member is stored under that name
            ' goes, even if it is a different object.
            MyBase.Remove(aObjectProperty.Name)

            Return True

        Catch ex As Exception

            Return False

        End Try

    End Function

    ''' <summary>
    ''' Tells back if a Prop is already inside the collection
    ''' </summary>
    ''' <param name="PropertyName">Name of the prop to be checked</param>
    ''' <returns>True if it is in the collection, else False</returns>
    Public Overloads Function Contains(PropertyName As String) As Boolean

        Try

            ' Any exception in the lookup is reported as False, the same as a missing name.
            Return Me.Keys.Contains(PropertyName)

        Catch ex As Exception

            Return False

        End Try

    End Function

#End Region

End Class
