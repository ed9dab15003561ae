' Installs a structure together with all the structures it depends on. The dependency list is
' gathered recursively, one query per structure, then reordered so that dependencies come before
' the structure itself. For each structure, the link SQL rows run on the databases those rows
' name, with one transaction per distinct database. A refresh command then runs inside a
' transaction on the main connection. Per-database transactions commit before the main one, and
' the cache is reloaded only after both.
Imports OBRIVIA.Data
Imports OBRIVIA.Utilities
Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Exceptions
Imports OBRIVIA.Processing

Public Class StructuresObjects
    ''' <summary>
    ''' Walks dependency links depth-first and appends each structure not already listed to
    ''' structuresToInstall, which is changed in place and also returned. A failure at any level
    ''' is thrown to the caller, so no partial list is installed.
    ''' </summary>
    Public Shared Function AddStrucutresRelations(ByVal StructureId As String, ByVal structuresToInstall As List(Of String)) As List(Of String)
        ' Each recursion level creates its own DataManager and closes it in Finally, so nested
        ' calls each hold one until they return.
        Dim dm As DataManager = New DataManager(LocalizedApplication.Current.ConnectionString, False, Nothing)


        Try

            Dim dt As DataTable = dm.DataTable(String.Format(LocalizedApplication.Current.Strings.StructuresSqlCommand, StructureId))


            If dt IsNot Nothing Then
                For Each rw In dt.Rows
                    ' Checking the list before recursing is what ends cycles: a structure that is
                    ' already listed is neither added again nor walked again.
                    If Not structuresToInstall.Contains(rw(LocalizedApplication.Current.Strings.StructureColumn)) Then
                        structuresToInstall.Add(rw(LocalizedApplication.Current.Strings.StructureColumn))
                        AddStrucutresRelations(rw(LocalizedApplication.Current.Strings.StructureColumn), structuresToInstall)
                    End If

                Next
            End If


        Catch ex As Exception


            Throw
        Finally
            If dm IsNot Nothing Then
                dm.Close()
                dm = Nothing
            End If
        End Try

        Return structuresToInstall
    End Function

    Public Shared Function CreateObject(ByVal StructureId As String, ByRef Ret As ProcessManager.ProcessHelper) As Boolean
        Dim coll As New BaseCollection
        Dim dm As New DataManager(LocalizedApplication.Current.ConnectionString, False, Nothing)
        Dim dt As DataTable
        Dim dr As DataRow
        Dim structures As List(Of String) = New List(Of String)

        Try
            structures = AddStrucutresRelations(StructureId, structures)

            ' The root ends up in the list when a dependency points back to it: A needs B and B
            ' needs A gives [B, A]. It is removed here so it runs only once. Reversing the
            ' discovery order puts the deepest dependencies first: A needs B and B needs C gives
            ' [B, C], then [C, B], then [C, B, A].
            structures.Remove(StructureId)
            structures.Reverse()
            structures.Add(StructureId)
            dm.BeginTrans()

            For Each strc In structures
                Try
                    dt = dm.DataTable(String.Format(LocalizedApplication.Current.Strings.StructureLinksSqlCommand, strc))
                    If dt IsNot Nothing Then
                        For Each dr In dt.Rows
                            ' The database value serves as both the collection key and the
                            ' connection string. Each distinct value therefore gets one
                            ' DataManager, whose transaction starts once and is reused by later
                            ' rows and structures.
                            If Not coll.ContainsKey(dr(LocalizedApplication.Current.Strings.DatabaseColumn).ToString) Then
                                coll.Add(dr(LocalizedApplication.Current.Strings.DatabaseColumn).ToString, New DataManager(dr(LocalizedApplication.Current.Strings.DatabaseColumn).ToString, False, Nothing))
                                CType(coll(dr(LocalizedApplication.Current.Strings.DatabaseColumn).ToString), DataManager).BeginTrans()

                            End If
                            With CType(coll(dr(LocalizedApplication.Current.Strings.DatabaseColumn).ToString), DataManager)
                                .ExecuteSql(dr(LocalizedApplication.Current.Strings.LinkColumn))
                                ' ExecuteSql reports failure through LastException instead of
                                ' throwing. Rethrowing it sends control to the inner Catch, which
                                ' rolls back every open per-database transaction and the main one.
                                If .LastException IsNot Nothing Then
                                    Ret.Success = False
                                    Ret.LastException = .LastException

                                    Throw .LastException
                                End If
                            End With

                        Next
                    End If
                    Dim SqlCommand = String.Format(LocalizedApplication.Current.Strings.StructureRefreshSqlCommand, strc)
                    dm.ExecuteSql(SqlCommand)
                    If dm.LastException IsNot Nothing Then
                        dm.RollbackTrans()
                        dm.Close()
                        Ret.Success = False
                        Ret.LastException = dm.LastException

                        Return False
                    End If
                Catch ex As Exception
                    For Each DataObj As DataManager In coll.Values
                        If DataObj.InTrans Then
                            DataObj.RollbackTrans()
                            DataObj.Close()

                        End If

                    Next
                    Ret.Success = False
                    Ret.LastException = ex
                    dm.RollbackTrans()
                    dm.Close()
                    Return False
                End Try


            Next
            ' A failure while committing reaches the outer Catch, which rolls back only the main
            ' connection.
            For Each DataObj As DataManager In coll.Values
                If DataObj.InTrans Then
                    DataObj.CommitTrans()
                    DataObj.Close()
                End If

            Next


            dm.CommitTrans()
            dm.Close()

            Dim CacheRet As ProcessManager.ProcessHelper = New ProcessManager.ProcessHelper
            ' The outcome of the reload, held in CacheRet, does not affect the returned value.
            SysProcess.ReloadCache(Nothing, CacheRet)

            Ret.JSCode = LocalizedApplication.Current.Strings.ReloadPageScript
            Ret.Success = True
            Return True
        Catch ex As Exception
            dm.RollbackTrans()
            dm.Close()
            Ret.Success = False
            Ret.LastException = ex
            Return False
        Finally
            ' This runs on every exit, including paths that already closed the managers, so Close
            ' can be called twice on the same object.
            If dm IsNot Nothing Then
                dm.Close()
                dm = Nothing
            End If
            For Each DataObj As DataManager In coll.Values
                If DataObj IsNot Nothing Then
                    DataObj.Close()
                    DataObj = Nothing
                End If

            Next


        End Try
    End Function
End Class
