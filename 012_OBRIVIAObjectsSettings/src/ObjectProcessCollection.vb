Imports OBRIVIA.Utilities.General

 
<Serializable()>
Public Class ObjectProcessCollection
    Inherits ClassCollection(Of ObjectProcess)

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Hands the serialized state to the base so that a deserialized collection gets its keyed
    ''' entries back.
    ''' </summary>
    Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub


    ''' <summary>
    ''' Keys the entry by its ProcessName. Any exception, such as the one a null argument causes
    ''' when its ProcessName is read, is swallowed and reported as False.
    ''' </summary>
    Public Overloads Function Add(ByVal aObjectProcess As ObjectProcess) As Boolean
        Try
            Me.Add(aObjectProcess.ProcessName, aObjectProcess)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Removes by key, so any entry stored under the same ProcessName goes, even if it is another
    ''' instance; failures return False.
    ''' </summary>
    Public Overloads Function Remove(ByVal aObjectProcess As ObjectProcess) As Boolean
        Try
            Me.Remove(aObjectProcess.ProcessName)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Checks only the keys, so the match is on ProcessName as the base compares keys.
    ''' </summary>
    Public Function Contains(ByVal ProcessName As String) As Boolean
        Try
            Return Me.Keys.Contains(ProcessName)
        Catch ex As Exception
            Return False
        End Try

    End Function
End Class
