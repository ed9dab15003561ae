Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Utilities.Cryptography
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Web
Imports Resources
#Region "Custom Namespace declarations"
Namespace Security
#End Region

Public Class IPLockout

#Region "These methods will be removed by the Primer development team. DO NOT MODIFY THESE METHODS."

    ''' <summary>
    ''' Shared by all threads, so only one request checks the cache and loads the lockout table at a
    ''' time.
    ''' </summary>
    Private Shared lock As New Object

    ''' <summary>
    ''' Returns a new view over the cached lockout table and loads the table from the database on
    ''' first use. Any failure is wrapped in an InvalidOperationException.
    ''' </summary>
    Private Shared Function getAllLockouts() As DataView
        Dim results As DataView
        SyncLock lock 'Multi-threaded application, syncrhonized the data collection to ensure that the data returned to the collection is valid.
            Try
                Dim dtLockouts As DataTable = Caching.MyCache.GetItem(StringTable.GetString0())
                If dtLockouts Is Nothing Then
                    'Data not in cache, retrieve from db
                    Dim database As String
                    Dim procedure As String

                    database = StringTable.GetString1()
                    procedure = StringTable.GetString2()

                    dtLockouts = New Data.DataManager(database).DataTable(procedure)

                    'Add to the collection
                    Caching.MyCache.AddItem(StringTable.GetString0(), dtLockouts, -1)
                End If
                ' Each call gets its own view, so the RowFilter set by one caller does not change
                ' another caller's results.
                results = New DataView(dtLockouts)
            Catch ex As Exception 'All errors are handled at the top of the stack.
                'Encapsulate the error type in a design specific exception for supportability.
                Throw New InvalidOperationException(StringTable.GetString3(), ex)
            End Try
        End SyncLock
        Return results
    End Function

    ''' <summary>
    ''' True when any row for this IP is in force; a null IP is matched as an empty string.
    ''' </summary>
    Public Shared Function IsIPBlocked(IP As String) As Boolean
        Dim results As Boolean
        SyncLock lock 'Row filters build indexes on the shared cached table, so filtering and reading are synchronized as well.
        Dim dv As DataView = getAllLockouts()
        ' Doubling single quotes escapes them for the RowFilter expression syntax.
        dv.RowFilter = String.Format(StringTable.GetString4(), If(IP, String.Empty).Replace("'", "''"))
        If dv.Count > 0 Then
            'This IP was Found. Check if the lockout time has been expired.
            For Each row As DataRowView In dv
                ' Rows whose start date is still in the future are skipped. Both date bounds are
                ' inclusive and use local time.
                If CDate(row(StringTable.GetString5())) <= Now Then
                    'Check the lockout expiry time.
                    If Util.IsBlank(row(StringTable.GetString6())) OrElse CDate(row(StringTable.GetString6())) >= Now Then
                        'Lockout expiration not set or Lock out expiration has not expired
                        Return True
                    End If
                End If
            Next
            ' Rows matched this IP, but none of them is in force.
            Return False
        Else
            results = False
        End If
        End SyncLock
        Return results
    End Function

#End Region
End Class
End Namespace
