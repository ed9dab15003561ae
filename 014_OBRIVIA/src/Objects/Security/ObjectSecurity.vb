' Holds per-user security settings for objects, reports and object processes, each type paired
' with a keyed collection. Objects are keyed by object name and reports by report name. Processes
' are keyed by object name and process name joined with a separator from the string table. Every
' collection method wraps the base collection call and turns any exception into False, or into
' Nothing for lookups, so errors never reach callers.
Option Explicit On

Imports OBRIVIA.Utilities.General
Imports Resources


Namespace Objects.Security

#Region "User Object: UserObjectSecurity"
''' <summary>
''' The permission flags start True, so an entry denies an action only where a flag is cleared. The
''' smart filter fields start as Nothing.
''' </summary>
<Serializable> Public Class UserObjectSecurity
    Friend _objectName As String
    Public _CanUpdate As Boolean = True
    Public _CanInsert As Boolean = True
    Public _CanDelete As Boolean = True
    Public _Visible As Boolean = True
    Public _Printable As Boolean = True
    Public _CollectionVisible As Boolean = True
    Friend _updateSmartFilter As String
    Friend _insertSmartFilter As String
    Friend _deleteSmartFilter As String
    Friend _viewSmartFilter As String
    Friend _collectionViewSmartFilter As String

End Class

<Serializable> Public Class UserObjectSecurityCollection
    Inherits ClassCollection(Of UserObjectSecurity)

    ''' <summary>
    ''' The key comes from _objectName, so it must be set before adding, and the same name is needed
    ''' later to remove the entry.
    ''' </summary>
    Public Function Add(ByVal UserObjectSecurity As UserObjectSecurity) As Boolean
        Try
            MyBase.Add(UserObjectSecurity._objectName, UserObjectSecurity)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Overloads Function Remove(ByVal UserObjectSecurity As UserObjectSecurity) As Boolean
        Try
            MyBase.Remove(UserObjectSecurity._objectName)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Checks keys only, so it tells whether an entry for the name exists, not what its flags
    ''' allow.
    ''' </summary>
    Public Function Contains(ByVal ObjectName As String) As Boolean
        Try
            Return Me.Keys.Contains(ObjectName)
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
#End Region

#Region "User Report: UserReportSecurity"
''' <summary>
''' _canPrint starts False, unlike the object flags, which start True.
''' </summary>
<Serializable> Public Class UserReportSecurity
    Friend _reportName As String
    Friend _canPrint As Boolean
End Class

<Serializable> Public Class UserReportSecurityCollection
    Inherits ClassCollection(Of UserReportSecurity)
    Public Function Add(ByVal UserReportSecurity As UserReportSecurity) As Boolean
        Try
            ' A report with no _reportName makes ToString throw, which is reported as False.
            MyBase.Add(UserReportSecurity._reportName.ToString, UserReportSecurity)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function Remove(ByVal UserReportSecurity As UserReportSecurity) As Boolean
        Try
            MyBase.Remove(UserReportSecurity._reportName.ToString)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    Public Function Remove(ReportName As String) As Boolean
        Try
            MyBase.Remove(ReportName)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    Public Function Contains(ReportName As String) As Boolean
        Try
            Return Me.Keys.Contains(ReportName)
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns Nothing both for a missing name and for any other failure of the indexer.
    ''' </summary>
    Public Function GetReport(ReportName As String) As UserReportSecurity
        Try
            Return Me(ReportName)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

End Class
#End Region

#Region "User Object Process (Action Button): UserProcessSecurity"
<Serializable> Public Class UserProcessSecurity
    Friend _objectName As String
    Friend _processName As String
    ''' <summary>
    ''' _isAllowed starts False, so a new process entry denies until it is set.
    ''' </summary>
    Friend _isAllowed As Boolean
    Friend _smartFilter As String

    ''' <summary>
    ''' The string-based Remove, Contains and GetProcess build this same key from the two names, so
    ''' the format has to match in all four places.
    ''' </summary>
    Friend Function GetProcessKey() As String
        Return _objectName + StringTable.GetString14() + _processName
    End Function
End Class

''' <summary>
''' Two entries with the same object and process names share one key.
''' </summary>
<Serializable> Public Class UserProcessSecurityCollection : Inherits ClassCollection(Of UserProcessSecurity)

    Public Function Add(ByVal UserProcessSecurity As UserProcessSecurity) As Boolean
        Try
            MyBase.Add(UserProcessSecurity.GetProcessKey, UserProcessSecurity)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function Remove(ByVal UserProcessSecurity As UserProcessSecurity) As Boolean
        Try
            MyBase.Remove(UserProcessSecurity.GetProcessKey)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function Remove(ByVal ObjectName As String, ProcessName As String) As Boolean
        Try
            MyBase.Remove(ObjectName + StringTable.GetString14() + ProcessName)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function Contains(ByVal ObjectName As String, ProcessName As String) As Boolean
        Try
            Return Me.Keys.Contains(ObjectName + StringTable.GetString14() + ProcessName)
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function GetProcess(ByVal ObjectName As String, ProcessName As String) As UserProcessSecurity
        Try
            Return Me(ObjectName + StringTable.GetString14() + ProcessName)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
End Class

#End Region

End Namespace
