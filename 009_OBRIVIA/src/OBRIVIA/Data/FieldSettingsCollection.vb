Imports OBRIVIA.Utilities.General
Namespace OBRIVIA.Data
    ''' <summary>
    ''' Serializable collection of FieldSettings keyed by each item's FieldName. Add and Remove
    ''' report failure as False instead of throwing.
    ''' </summary>
    <Serializable()>
    Public Class FieldSettingsCollection
        Inherits ClassCollection(Of FieldSettings)

    ''' <summary>
    ''' Lets deserialization rebuild the collection through the base class's serialization
    ''' constructor.
    ''' </summary>
    Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub


        Public Sub New()
        End Sub

        Public Function Add(aField As FieldSettings) As Boolean

            Try

                MyBase.Add(aField.FieldName, aField)

                Return True

            Catch ex As Exception

                Return False

            End Try

        End Function

        Public Function Remove(aField As FieldSettings) As Boolean
            Try

                ' Only FieldName is used, so any FieldSettings with the same name removes the
                ' stored entry.
                MyBase.Remove(aField.FieldName)

                Return True

            Catch ex As Exception

                Return False

            End Try
        End Function

        Public Function Contains(FieldName As String) As Boolean
            Try

                Return MyBase.Keys.Contains(FieldName)

            Catch ex As Exception
                Return False
            End Try

        End Function


    End Class
End Namespace
