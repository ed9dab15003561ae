Imports OBRIVIA.Configuration.Tokens
Imports OBRIVIA.Data
Imports OBRIVIA.Objects.Settings
Imports OBRIVIA.Processing
Imports OBRIVIA.Utilities.General

Namespace Objects

    ''' <summary>
    ''' One entity of a configured object: loaded by a where clause (the first row of the object's table that meets
    ''' it), or new when the where is blank or meets no row. Its values are read and written by property name.
    ''' </summary>
    Public Class EntityObject
        Inherits EntityBase

        Private ReadOnly _values As New BaseCollection()
        Private _isNew As Boolean = True

        Public Sub New(name As String, token As ConfToken)
            MyClass.New(name, String.Empty, token, Nothing)
        End Sub

        Public Sub New(name As String, token As ConfToken, dm As DataManager)
            MyClass.New(name, String.Empty, token, dm)
        End Sub

        Public Sub New(name As String, where As String, token As ConfToken)
            MyClass.New(name, where, token, Nothing)
        End Sub

        Public Sub New(name As String, where As String, token As ConfToken, dm As DataManager)
            MyBase.New(name, where, token, dm)
            For Each p As String In _conf.Properties.Keys
                _values(p) = Nothing
            Next
            If Not String.IsNullOrWhiteSpace(_where) Then
                Dim dt As DataTable = _dm.DataTable("SELECT * FROM " & QuotedTable() & WhereSql(), 0, 1)
                If _dm.LastException IsNot Nothing Then Throw _dm.LastException
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then Fill(dt.Rows(0))
            End If
        End Sub

        ''' <summary>An entity from a row its collection has read.</summary>
        Friend Sub New(name As String, token As ConfToken, dm As DataManager, row As DataRow)
            MyBase.New(name, String.Empty, token, dm)
            Fill(row)
        End Sub

        Private Sub Fill(row As DataRow)
            For Each c As DataColumn In row.Table.Columns
                _values(c.ColumnName) = If(row.IsNull(c), Nothing, row(c))
            Next
            _isNew = False
            _where = KeyWhere()
        End Sub

        ''' <summary>The value of a property (DBNull when it is NULL or not set).</summary>
        Default Public Property Item(propertyName As String) As Object
            Get
                Dim v As Object = Nothing
                If _values.TryGetValue(propertyName, v) AndAlso v IsNot Nothing Then Return v
                Return DBNull.Value
            End Get
            Set(value As Object)
                _values(propertyName) = If(TypeOf value Is DBNull, Nothing, value)
            End Set
        End Property

        Public ReadOnly Property IsNew As Boolean
            Get
                Return _isNew
            End Get
        End Property

        ''' <summary>The key columns with their values.</summary>
        Public ReadOnly Property KeyCollection As BaseCollection
            Get
                Dim keys As New BaseCollection()
                For Each k As String In _conf.KeyFields
                    keys(k) = Item(k)
                Next
                Return keys
            End Get
        End Property

        ''' <summary>
        ''' The entity's row as stored (the original version) with the entity's values set over it (the current
        ''' version), so that GetChanges holds it with both; no row while the entity is new.
        ''' </summary>
        Public Function GetData() As DataSet
            Dim data As DataSet = CheckedValue(_dm.DataSet("SELECT * FROM " & QuotedTable() & If(_isNew, " WHERE 1 = 0", WhereSql()), _conf.TableName))
            data.AcceptChanges()
            For Each row As DataRow In data.Tables(0).Rows
                For Each c As DataColumn In data.Tables(0).Columns
                    If _values.ContainsKey(c.ColumnName) Then row(c) = Item(c.ColumnName)
                Next
            Next
            Return data
        End Function

        ''' <summary>What the last insert, update or delete left for the client: process names, script, messages.</summary>
        Public Class ReturnValues
            Public Property JSCode As String
            Public Property LastProcessName As String
            Public Property LastAfterProcessName As String
            Public Property WarningMessage As String
            Public Property SuccessMessage As String
        End Class

        Private _lastReturn As New ReturnValues()

        ''' <summary>What the last insert, update or delete left (its process names as given, a process's script and messages).</summary>
        Public ReadOnly Property LastReturnValues As ReturnValues
            Get
                Return _lastReturn
            End Get
        End Property

        Private Sub StartReturn(lastProcessName As Object, lastAfterProcessName As Object)
            _lastReturn = New ReturnValues With {.LastProcessName = If(lastProcessName Is Nothing, Nothing, lastProcessName.ToString()),
                                                 .LastAfterProcessName = If(lastAfterProcessName Is Nothing, Nothing, lastAfterProcessName.ToString())}
        End Sub

        Protected Overrides Function ParseValues() As BaseCollection
            Return New BaseCollection(_values)
        End Function

        ''' <summary>
        ''' The related collection childCollection (a relation of the object's settings) limited to the rows that
        ''' belong to this entity: each "parentColumn = childColumn" pair of the relation matches this entity's value.
        ''' </summary>
        Public Function RelatedObjects(childCollection As String) As EntityCollection
            If Not _conf.RelatedObjects.ContainsKey(childCollection) Then Throw New ArgumentException("No relation " & childCollection & " of " & _name, NameOf(childCollection))
            Dim parts As New List(Of String)
            For Each pair As String In _conf.RelatedObjects(childCollection).Relation.Split("|"c)
                If String.IsNullOrWhiteSpace(pair) Then Continue For
                Dim cols As String() = pair.Split("="c)
                Dim v As Object = Item(cols(0).Trim())
                parts.Add(_dm.QuoteName(cols(1).Trim()) & If(IsDBNull(v), " IS NULL", " = '" & v.ToString().Replace("'", "''") & "'"))
            Next
            Return New EntityCollection(childCollection, String.Join(" AND ", parts), _token, _dm)
        End Function

        ''' <summary>
        ''' The properties the user may see (only those named in the "|" list names, when it is not blank), with
        ''' their layout and, when withValues, the entity's values.
        ''' </summary>
        Public Function BasicProperties(names As String, withValues As Boolean) As BasicPropertyCollection
            Dim wanted As String() = If(String.IsNullOrWhiteSpace(names), Nothing, names.Split("|"c).Select(Function(n) n.Trim()).ToArray())
            Dim list As New BasicPropertyCollection()
            For Each p As ObjectProperty In _conf.Properties.Values
                If Not p.CanView Then Continue For
                If wanted IsNot Nothing AndAlso Not wanted.Contains(p.Name, StringComparer.OrdinalIgnoreCase) Then Continue For
                list.Add(p.Name, New BasicProperty With {.Name = p.Name, .Label = p.Label, .Value = If(withValues, Item(p.Name), Nothing),
                    .PositionX = p.PositionX, .PositionY = p.PositionY, .Width = p.Width, .Height = p.Height,
                    .WebComponent = p.WebComponent, .OfflineWebComponent = p.OfflineWebComponent, .IconClass = p.IconClass})
            Next
            Return list
        End Function

        ''' <summary>The object's properties (their settings), by name.</summary>
        Public Function Properties() As ObjectPropertyCollection
            Return _conf.Properties
        End Function

        ''' <summary>The where clause that finds this entity by its keys (the load where while a key is not set).</summary>
        Public ReadOnly Property KeyWhereString As String
            Get
                Return KeyWhere()
            End Get
        End Property

        ''' <summary>The where clause of this entity by its keys, the values as inline text (for callers that keep it).</summary>
        Private Function KeyWhere() As String
            Dim parts As New List(Of String)
            For Each k As String In _conf.KeyFields
                Dim v As Object = Item(k)
                If IsDBNull(v) Then Return _where
                parts.Add(_dm.QuoteName(k) & " = '" & v.ToString().Replace("'", "''") & "'")
            Next
            Return String.Join(" AND ", parts)
        End Function

        ''' <summary>Notes in the trace that the user viewed the entity, for objects that are auditable.</summary>
        Public Sub LogView()
            If _conf.Auditable > 0 Then Trace.TraceInformation("View of {0} where {1} by {2}", _name, _where, _token.UserSecurity.UserName)
        End Sub

        Public Function CanInsert() As Boolean
            Return _token.UserSecurity.CanInsertObject(_conf, _where, _dm)
        End Function

        Public Function CanUpdate() As Boolean
            Return _token.UserSecurity.CanUpdateObject(_conf, _where, _dm)
        End Function

        Public Function CanDelete() As Boolean
            Return _token.UserSecurity.CanDeleteObject(_conf, _where, _dm)
        End Function

        ''' <summary>The columns of the object's table that this entity holds a value for.</summary>
        Private Function SetColumns(withKeys As Boolean) As List(Of String)
            Dim table As DataTable = _dm.DataTable("SELECT * FROM " & QuotedTable() & " WHERE 1 = 0")
            Dim cols As New List(Of String)
            For Each c As DataColumn In table.Columns
                If Not withKeys AndAlso _conf.KeyFields.Contains(c.ColumnName) Then Continue For
                If _values.ContainsKey(c.ColumnName) AndAlso (Not IsDBNull(Item(c.ColumnName)) OrElse Not withKeys) Then cols.Add(c.ColumnName)
            Next
            Return cols
        End Function

        ''' <summary>Where by key parameters @k0, @k1… added to ps.</summary>
        Private Function KeyParamsWhere(ps As List(Of System.Data.Common.DbParameter)) As String
            Dim parts As New List(Of String)
            Dim i As Integer = 0
            For Each k As String In _conf.KeyFields
                parts.Add(_dm.QuoteName(k) & " = @k" & i)
                ps.Add(NewParameter("k" & i, Item(k)))
                i += 1
            Next
            Return String.Join(" AND ", parts)
        End Function

        ''' <summary>The values of cols as parameters @p0, @p1…</summary>
        Private Function ValueParams(cols As List(Of String)) As List(Of System.Data.Common.DbParameter)
            Return Enumerable.Range(0, cols.Count).Select(Function(i) NewParameter("p" & i, Item(cols(i)))).ToList()
        End Function

        ''' <summary>Runs work when the user may (allowed Nothing: no check); a refusal or a failure goes to LastException.</summary>
        Private Function Guarded(allowed As Func(Of Boolean), action As String, work As Action) As Boolean
            Try
                LastException = Nothing
                If allowed IsNot Nothing AndAlso Not allowed() Then Throw New UnauthorizedAccessException(action & " denied on " & _name)
                work()
                Return True
            Catch ex As Exception
                LastException = ex
                Return False
            End Try
        End Function

        ''' <summary>Runs a statement; returns the rows affected, throws the data manager's failure.</summary>
        Private Function Execute(sql As String, ps As List(Of System.Data.Common.DbParameter)) As Integer
            Dim rows As Integer = _dm.ExecuteSql(sql, ps)
            If _dm.LastException IsNot Nothing Then Throw _dm.LastException
            Return rows
        End Function

        ''' <summary>Inserts the entity the way its object configures (see RunUpdate).</summary>
        Public Function Insert(Optional checkSecurity As Boolean = True, Optional lastProcessName As Object = Nothing, Optional lastAfterProcessName As Object = Nothing) As Boolean
            Return RunUpdate(_conf.InsertType, _conf.InsertProcessName, Function() StandardInsert(checkSecurity), lastProcessName, lastAfterProcessName, _conf.BeforeInsert, _conf.AfterInsert)
        End Function

        ''' <summary>Inserts the entity when the user may; an empty single key gets the identity the table gives.</summary>
        Private Function StandardInsert(checkSecurity As Boolean) As Boolean
            Return Guarded(If(checkSecurity, New Func(Of Boolean)(AddressOf CanInsert), Nothing), "Insert",
                Sub()
                    Dim cols As List(Of String) = SetColumns(True)
                    Dim ps As List(Of System.Data.Common.DbParameter) = ValueParams(cols)
                    Dim sql As String = "INSERT INTO " & QuotedTable() & " (" & String.Join(", ", cols.Select(Function(c) _dm.QuoteName(c))) &
                                        ") VALUES (" & String.Join(", ", Enumerable.Range(0, cols.Count).Select(Function(i) "@p" & i)) & ")"
                    Dim identity As Boolean = _conf.KeyFields.Count = 1 AndAlso IsDBNull(Item(CStr(_conf.KeyFields(0))))
                    Dim keepOpen As Boolean = _dm.KeepOpen
                    If identity Then _dm.KeepOpen = True
                    Try
                        If Execute(sql, ps) <> 1 Then Throw New InvalidOperationException("No row inserted in " & _conf.TableName)
                        If identity Then Item(CStr(_conf.KeyFields(0))) = _dm.GetValue("SELECT LAST_INSERT_ID()")
                    Finally
                        If identity Then
                            _dm.KeepOpen = keepOpen
                            If Not keepOpen AndAlso Not _dm.InTrans Then _dm.Close()
                        End If
                    End Try
                    _isNew = False
                    _where = KeyWhere()
                End Sub)
        End Function

        ''' <summary>Writes the entity the way its object configures (see RunUpdate); a new entity is inserted.</summary>
        Public Function Update(Optional checkSecurity As Boolean = True, Optional lastProcessName As Object = Nothing, Optional lastAfterProcessName As Object = Nothing) As Boolean
            If _isNew Then Return Insert(checkSecurity, lastProcessName, lastAfterProcessName)
            Return RunUpdate(_conf.UpdateType, _conf.UpdateProcessName, Function() StandardUpdate(checkSecurity), lastProcessName, lastAfterProcessName, _conf.BeforeUpdate, _conf.AfterUpdate)
        End Function

        ''' <summary>Writes the entity's values to its row when the user may; a new entity is inserted.</summary>
        Private Function StandardUpdate(checkSecurity As Boolean) As Boolean
            If _isNew Then Return StandardInsert(checkSecurity)
            Return Guarded(If(checkSecurity, New Func(Of Boolean)(AddressOf CanUpdate), Nothing), "Update",
                Sub()
                    Dim cols As List(Of String) = SetColumns(False)
                    Dim ps As List(Of System.Data.Common.DbParameter) = ValueParams(cols)
                    Execute("UPDATE " & QuotedTable() & " SET " & String.Join(", ", Enumerable.Range(0, cols.Count).Select(Function(i) _dm.QuoteName(cols(i)) & " = @p" & i)) &
                            " WHERE " & KeyParamsWhere(ps), ps)
                End Sub)
        End Function

        ''' <summary>Deletes the entity the way its object configures (see RunUpdate).</summary>
        Public Function Delete(Optional checkSecurity As Boolean = True, Optional lastProcessName As Object = Nothing, Optional lastAfterProcessName As Object = Nothing) As Boolean
            Return RunUpdate(_conf.DeleteType, _conf.DeleteProcessName, Function() StandardDelete(checkSecurity), lastProcessName, lastAfterProcessName, _conf.BeforeDelete, _conf.AfterDelete)
        End Function

        ''' <summary>Deletes the entity's row when the user may.</summary>
        Private Function StandardDelete(checkSecurity As Boolean) As Boolean
            Return Guarded(If(checkSecurity, New Func(Of Boolean)(AddressOf CanDelete), Nothing), "Delete",
                Sub()
                    Dim ps As New List(Of System.Data.Common.DbParameter)
                    Execute("DELETE FROM " & QuotedTable() & " WHERE " & KeyParamsWhere(ps), ps)
                    _isNew = True
                End Sub)
        End Function

        Public Function InsertProcess(aTableName As String, updateType As ObjectSettings.eUpdateType, processName As String) As Boolean
            Return RunUpdate(updateType, processName, Function() StandardInsert(True))
        End Function

        Public Function UpdateProcess(updateType As ObjectSettings.eUpdateType, processName As String) As Boolean
            Return RunUpdate(updateType, processName, Function() StandardUpdate(True))
        End Function

        Public Function DeleteProcess(aTableName As String, updateType As ObjectSettings.eUpdateType, processName As String) As Boolean
            Return RunUpdate(updateType, processName, Function() StandardDelete(True))
        End Function

        ''' <summary>
        ''' Runs the process beforeProcessName (a failure stops the save), the save the way updateType says, then, when it
        ''' succeeded, the process afterProcessName. Standard: the plain statement; DoNothing: nothing; StoredProcedure /
        ''' ERPStoredProcedure: the procedure processName with the entity's values; DllProcess: the configured process
        ''' processName on this entity. When the object's DefaultTransactionOn is set, all of it runs in one transaction of
        ''' the data manager (unless that is already in one), rolled back on any failure.
        ''' </summary>
        Private Function RunUpdate(updateType As ObjectSettings.eUpdateType, processName As String, standard As Func(Of Boolean),
                                   Optional lastProcessName As Object = Nothing, Optional lastAfterProcessName As Object = Nothing,
                                   Optional beforeProcessName As String = Nothing, Optional afterProcessName As String = Nothing) As Boolean
            Dim ownTrans As Boolean = _conf.DefaultTransactionOn AndAlso Not _dm.InTrans
            Try
                LastException = Nothing
                StartReturn(lastProcessName, lastAfterProcessName)
                If ownTrans Then _dm.BeginTrans()
                Dim ok As Boolean = RunUpdateSteps(updateType, processName, standard, beforeProcessName, afterProcessName)
                If ownTrans Then
                    If ok Then _dm.CommitTrans() Else _dm.RollbackTrans()
                End If
                Return ok
            Catch ex As Exception
                LastException = ex
                If ownTrans AndAlso _dm.InTrans Then _dm.RollbackTrans()
                Return False
            End Try
        End Function

        Private Function RunUpdateSteps(updateType As ObjectSettings.eUpdateType, processName As String, standard As Func(Of Boolean),
                                        beforeProcessName As String, afterProcessName As String) As Boolean
            If Not RunProcess(beforeProcessName) Then Return False
            Dim ok As Boolean
            If updateType Is Nothing OrElse updateType = ObjectSettings.eUpdateType.Standard Then
                ok = standard()
            ElseIf updateType = ObjectSettings.eUpdateType.DoNothing Then
                ok = True
            ElseIf updateType = ObjectSettings.eUpdateType.DllProcess Then
                ok = RunProcess(processName)
            Else
                Dim values As New BaseCollection(_values)
                If updateType = ObjectSettings.eUpdateType.ERPStoredProcedure Then
                    ok = _dm.ExecuteERPStored(processName, values, False)
                Else
                    ok = _dm.ExecuteStored(processName, values)
                End If
                If Not ok Then LastException = If(_dm.LastException, New InvalidOperationException(processName))
            End If
            Return ok AndAlso RunProcess(afterProcessName)
        End Function

        ''' <summary>
        ''' Runs the configured process processName (none when blank) on this entity; its script and messages go to
        ''' LastReturnValues (kept over the process's own writes of the entity), its failure to LastException.
        ''' </summary>
        Private Function RunProcess(processName As String) As Boolean
            If String.IsNullOrWhiteSpace(processName) Then Return True
            Dim kept As ReturnValues = _lastReturn
            Dim ret As ProcessManager.ProcessHelper = New ProcessManager(processName, _token).run(Me, Nothing, True)
            _lastReturn = kept
            If Not ret.Success Then LastException = If(ret.LastException, New InvalidOperationException(processName))
            _lastReturn.JSCode = If(ret.JSCode, _lastReturn.JSCode)
            _lastReturn.WarningMessage = If(ret.WarningMessage, _lastReturn.WarningMessage)
            _lastReturn.SuccessMessage = If(ret.SuccessMessage, _lastReturn.SuccessMessage)
            Return ret.Success
        End Function

    End Class

End Namespace
