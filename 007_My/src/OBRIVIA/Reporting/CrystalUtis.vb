' Builds Crystal Reports documents that read from the SQL Server database named in a connection
' string, and exports them as PDF. The CrystalReportDocument constructor loads the report file and
' points every table of the main report and its subreports at that database. It then optionally
' formats a SQL filter and adds a filtered command table, sets typed parameter values, and merges
' a record selection formula. GetReportStream exports the loaded document and disposes it. Under
' Option Compare Text, every "=" and Select Case string comparison in the file ignores case.
Option Compare Text
Option Explicit On

Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Utilities.SQL


Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Imports Resources


Namespace OBRIVIA.Reporting
    Public Class CrystalReportModes
        ''' <summary>
        ''' Matches the upper-cased mode against five string-table entries, and the comparison
        ''' ignores case anyway. Any other text falls through to PDF, and a Nothing mode throws on
        ''' ToUpper.
        ''' </summary>
        Public Shared Function getReportMode(ByVal mode As String) As eReportModes
            Select Case mode.ToUpper()
                Case StringTable.Text0() : Return eReportModes.CRYSTAL
                Case StringTable.Text1() : Return eReportModes.WORD
                Case StringTable.Text2() : Return eReportModes.EXCEL
                Case StringTable.Text3() : Return eReportModes.EXCELR
                Case StringTable.Text4() : Return eReportModes.EXCELW

                Case Else
                    Return eReportModes.PDF
            End Select
        End Function
    End Class

    ''' <summary>
    ''' The constructor does all the loading and setup. Callers then export through GetReportStream
    ''' or release the report with Dispose.
    ''' </summary>
    Public Class CrystalReportDocument
        Public ReportDoc As New CrystalDecisions.CrystalReports.Engine.ReportDocument
        Public ReportDescrip As String = StringTable.Text5()

        Public Sub New(ByVal ReportPath As String, ByVal ConnString As String, _
                       ByVal ReportMode As eReportModes, ByVal ReportParams As List(Of KeyValuePairs), _
                       ByVal ObjectTableName As String, ByVal ObjSQLFilter As String, _
                       ByVal ReportSelectionFormula As String, ByVal FilterReportReplacingSentence As Boolean, _
                       ByVal KeyCollection As ArrayList, Optional ByVal UseTLS1_2 As Boolean = False)

            Try
                ' Each of these starts from the same string-table entry and is overwritten from
                ' the connection string. IntegratedSecurity stays False, so every table logs on
                ' with the user ID and password.
                Dim ServerName As String = StringTable.Text6()
                Dim DbName As String = StringTable.Text6()
                Dim UserID As String = StringTable.Text6()
                Dim Password As String = StringTable.Text6()
                Dim IntegratedSecurity As Boolean = False


                ' A malformed connection string throws here, and the outer Catch disposes the
                ' document and wraps the exception.
                Dim builder As New SqlConnectionStringBuilder(ConnString)
                ServerName = builder.DataSource
                DbName = builder.InitialCatalog
                UserID = builder.Item(StringTable.Text7()).ToString()
                Password = builder.Item(StringTable.Text8()).ToString()

                ' The report file must be loaded before its Database.Tables can be read.
                ReportDoc.Load(ReportPath)
                For Each table As CrystalDecisions.CrystalReports.Engine.Table In ReportDoc.Database.Tables
                    Dim ConnInfo As ConnectionInfo = table.LogOnInfo.ConnectionInfo

                    'TLS1.2 issue
                    If UseTLS1_2 Then
                        For Each par As CrystalDecisions.Shared.NameValuePair2 In table.LogOnInfo.ConnectionInfo.Attributes.Collection
                            If par.Name = StringTable.Text9() Then
                                CallByName(CallByName(par.Value, StringTable.Text10(), CallType.Get), StringTable.Text11(), CallType.Method, StringTable.Text12(), StringTable.Text13())
                            End If
                        Next
                    End If
                    ' Every table of the main report gets the same server, database and
                    ' credentials, replacing whatever the report file stored.
                    ConnInfo.DatabaseName = DbName
                    ConnInfo.UserID = UserID
                    ConnInfo.Password = Password
                    ConnInfo.ServerName = ServerName
                    ConnInfo.IntegratedSecurity = IntegratedSecurity
                    ConnInfo = Nothing
                Next
                ReportDoc.SetDatabaseLogon(UserID, Password, ServerName, DbName)

                ' Subreports keep their own table collections. The same per-table logon and TLS
                ' handling is repeated for each one, followed by a subreport-level
                ' SetDatabaseLogon.
                For Each subreport As CrystalDecisions.CrystalReports.Engine.ReportDocument In ReportDoc.Subreports
                    For Each table As CrystalDecisions.CrystalReports.Engine.Table In subreport.Database.Tables
                        Dim ConnInfo As ConnectionInfo = table.LogOnInfo.ConnectionInfo

                        'TLS1.2 issue
                        If UseTLS1_2 Then
                            For Each par As CrystalDecisions.Shared.NameValuePair2 In table.LogOnInfo.ConnectionInfo.Attributes.Collection
                                If par.Name = StringTable.Text9() Then
                                    CallByName(CallByName(par.Value, StringTable.Text10(), CallType.Get), StringTable.Text11(), CallType.Method, StringTable.Text12(), StringTable.Text13())
                                End If
                            Next
                        End If
                        ConnInfo.DatabaseName = DbName
                        ConnInfo.UserID = UserID
                        ConnInfo.Password = Password
                        ConnInfo.ServerName = ServerName
                        ConnInfo.IntegratedSecurity = IntegratedSecurity
                        ConnInfo = Nothing

                    Next
                    subreport.SetDatabaseLogon(UserID, Password, ServerName, DbName)
                Next

                If (Not IsBlank(ObjSQLFilter)) Then
                    SetSQLFilters(ObjSQLFilter)
                    ' When FilterReportReplacingSentence is True, the filter is formatted but no
                    ' command table is added here.
                    If Not FilterReportReplacingSentence Then
                        Me.CreateRelatedTables(ObjectTableName, ObjSQLFilter, ReportDoc, ServerName, DbName, UserID, Password, KeyCollection)
                    End If
                End If

                ' The inner Try gives parameter failures their own message, and the outer Catch
                ' then wraps that exception again with the report path.
                Try
                    If (ReportParams IsNot Nothing AndAlso ReportParams.Count > 0) Then

                        For Each KeyVal As OBRIVIA.Utilities.General.KeyValuePairs In ReportParams
                            Dim Value As New ParameterValues
                            Dim Param As New CrystalDecisions.Shared.ParameterDiscreteValue

                            ' ParameterFields(KeyVal.Key) requires the key to name a parameter of
                            ' the report, otherwise it throws. Value kinds not listed leave
                            ' Param.Value unset.
                            Select Case ReportDoc.ParameterFields(KeyVal.Key).ParameterValueType
                                Case ParameterValueKind.BooleanParameter : Param.Value = CBool(KeyVal.Value)
                                Case ParameterValueKind.CurrencyParameter : Param.Value = KeyVal.Value
                                Case ParameterValueKind.DateParameter : Param.Value = CDate(KeyVal.Value)
                                ' Only date-time parameters are converted to UTC after CDate
                                ' parses the text, while plain date parameters keep the parsed
                                ' value.
                                Case ParameterValueKind.DateTimeParameter : Param.Value = CDate(KeyVal.Value).ToUniversalTime()
                                Case ParameterValueKind.NumberParameter : Param.Value = KeyVal.Value
                                Case ParameterValueKind.StringParameter : Param.Value = KeyVal.Value
                                Case ParameterValueKind.TimeParameter : Param.Value = KeyVal.Value
                            End Select

                            Value.Add(Param)
                            ' Assigning a new ParameterValues replaces any current values with
                            ' this single discrete value.
                            ReportDoc.ParameterFields(KeyVal.Key).CurrentValues = Value
                        Next

                    End If
                Catch ex As Exception
                    Throw New InvalidOperationException(StringTable.Text14(), ex)
                End Try

                ' When the stored formula contains Text15, every match of pattern Text16 is
                ' removed, with ^ and $ matching at each line.
                If (ReportDoc.RecordSelectionFormula.Contains(StringTable.Text15())) Then
                    ReportDoc.RecordSelectionFormula = Regex.Replace(ReportDoc.RecordSelectionFormula, StringTable.Text16(), String.Empty, RegexOptions.Multiline)
                End If
                If Not IsBlank(ReportSelectionFormula) Then
                    ' The stored formula counts as empty if nothing but whitespace remains after
                    ' removing four string-table tokens. In that case the caller's formula
                    ' replaces it, otherwise it is appended after the Text21 connector.
                    If IsBlank(ReportDoc.RecordSelectionFormula.Replace(StringTable.Text17(), StringTable.Text6()).Replace(StringTable.Text18(), StringTable.Text6()).Replace(StringTable.Text19(), StringTable.Text6()).Replace(StringTable.Text20(), StringTable.Text6())) Then
                        ReportDoc.RecordSelectionFormula = ReportSelectionFormula
                    Else
                        ReportDoc.RecordSelectionFormula &= (StringTable.Text21() & ReportSelectionFormula)
                    End If
                End If
            Catch ex As Exception
                ' Disposing here releases the loaded report before the wrapped exception, whose
                ' message includes ReportPath.
                ReportDoc.Dispose()
                Throw New InvalidOperationException(String.Format(StringTable.Text22(), ReportPath), ex)
            End Try
        End Sub

        ''' <summary>
        ''' Logs on through the client document, reads the report's generated SQL and merges
        ''' ReportFilter into it with AddWhere. When ReportTableName is not blank, the table is
        ''' replaced by that SQL as a command table. Tables(0) requires the report to have at least
        ''' one table.
        ''' </summary>
        Private Overloads Sub CreateRelatedTables(ByVal ReportTableName As String, ByVal ReportFilter As String, ByRef ReportDocument As CrystalDecisions.CrystalReports.Engine.ReportDocument, ByVal ServerName As String, ByVal DbName As String, ByVal UserID As String, ByVal Password As String, ByVal IntegratedSecurity As Boolean)
            Dim myConn As CrystalDecisions.Shared.ConnectionInfo = New CrystalDecisions.Shared.ConnectionInfo
            myConn.Attributes = ReportDoc.Database.Tables(0).LogOnInfo.ConnectionInfo.Attributes
            myConn.DatabaseName = DbName
            myConn.UserID = UserID
            myConn.Password = Password
            myConn.ServerName = ServerName
            myConn.IntegratedSecurity = IntegratedSecurity

            Dim clientDoc As CrystalDecisions.ReportAppServer.ClientDoc.ISCDReportClientDocument = ReportDoc.ReportClientDocument
            clientDoc.DatabaseController.LogonEx(ServerName, DbName, UserID, Password)

            Dim path As New CrystalDecisions.ReportAppServer.DataDefModel.GroupPath
            Dim strSQL As String = StringTable.Text6()
            ' An empty GroupPath asks for the report-level statement, and strSQL is filled through
            ' the call.
            clientDoc.RowsetController.GetSQLStatement(path, strSQL)
            strSQL = AddWhere(strSQL, ReportFilter, True)

            Try
                If Not IsBlank(ReportTableName) Then ReportDoc.SetSQLCommandTable(myConn, ReportTableName, strSQL)
            Catch ex As Exception
                ' The message carries the original error text plus the SQL with every Text24
                ' occurrence removed.
                Throw New InvalidOperationException(ex.Message & StringTable.Text23() & strSQL.Replace(StringTable.Text24(), StringTable.Text6()) & StringTable.Text25(), ex)
            End Try

        End Sub
        ''' <summary>
        ''' Only tables whose name equals ReportTableName, ignoring case, are handled. For each one,
        ''' a filtered command table over the same table is added and inner-joined to it on every
        ''' key in KeyCollection. A formula fragment built from the first key is then added to the
        ''' selection formula. KeyCollection must hold at least one key, or KeyCollection(0) throws.
        ''' </summary>
        Private Overloads Sub CreateRelatedTables(ByVal ReportTableName As String, ByVal ReportFilter As String, ByRef ReportDocument As CrystalDecisions.CrystalReports.Engine.ReportDocument, ByVal ServerName As String, ByVal DbName As String, ByVal UserID As String, ByVal Password As String, ByVal KeyCollection As ArrayList)

            Dim clientDoc As CrystalDecisions.ReportAppServer.ClientDoc.ISCDReportClientDocument = ReportDoc.ReportClientDocument
            clientDoc.DatabaseController.LogonEx(ServerName, DbName, UserID, Password)

            For Each table As CrystalDecisions.ReportAppServer.DataDefModel.Table In clientDoc.Database.Tables
                If Not table.Name.ToString.ToLower = ReportTableName.ToLower Then
                    Continue For
                End If
                Dim cmdTable As New CrystalDecisions.ReportAppServer.DataDefModel.CommandTable
                ' Clone(True) gives the command table its own connection info instead of sharing
                ' the source table's object.
                cmdTable.ConnectionInfo = table.ConnectionInfo.Clone(True)

                cmdTable.CommandText = AddWhere(StringTable.Text26() & ReportTableName & StringTable.Text27(), ReportFilter, True)
                cmdTable.DataFields = table.DataFields

                ' The name and alias get the Text28 suffix so the link can tell the command table
                ' apart from the source table.
                cmdTable.Name = ReportTableName & StringTable.Text28()
                cmdTable.Alias = ReportTableName & StringTable.Text28()
                Dim myTableLink As New CrystalDecisions.ReportAppServer.DataDefModel.TableLink
                myTableLink.SourceTableAlias = ReportTableName
                myTableLink.TargetTableAlias = ReportTableName & StringTable.Text28()

                ' An inner join drops rows of the report's table that have no match in the
                ' filtered command table, which is what applies the filter to the report.
                myTableLink.JoinType = CrystalDecisions.ReportAppServer.DataDefModel.CrTableJoinTypeEnum.crTableJoinTypeInner
                ' Both sides use the same field names because the command table selects from the
                ' same table.
                For Each key As String In KeyCollection
                    myTableLink.SourceFieldNames.Add(key)
                    myTableLink.TargetFieldNames.Add(key)
                Next
                ' The table is added without relations, and the link is added only afterwards,
                ' once its target alias exists in the document.
                clientDoc.DatabaseController.AddTable(cmdTable, System.Reflection.Missing.Value)
                clientDoc.DatabaseController.AddTableLink(myTableLink)
                Dim tableJoin As String = StringTable.Text29() & ReportTableName & StringTable.Text30() & KeyCollection(0).ToString & StringTable.Text31() & ReportTableName & StringTable.Text30() & KeyCollection(0).ToString & StringTable.Text32()

                ' A blank formula is replaced by the Text33 form, and an existing one is extended
                ' with the Text35 connector.
                If IsBlank(ReportDoc.RecordSelectionFormula) Then
                    ReportDoc.RecordSelectionFormula = (StringTable.Text33() & tableJoin & StringTable.Text34())
                Else
                    ReportDoc.RecordSelectionFormula &= (StringTable.Text35() & tableJoin & StringTable.Text34())
                End If
            Next table
        End Sub
        ''' <summary>
        ''' After this ReportDoc is Nothing, so a second Dispose or any later use of ReportDoc
        ''' throws NullReferenceException.
        ''' </summary>
        Public Sub Dispose()
            ReportDoc.Dispose()
            ReportDoc = Nothing
        End Sub

        ''' <summary>
        ''' Formats each field placeholder of the SQL filter in place.
        ''' </summary>
        Private Sub SetSQLFilters(ByRef SQLFilter As String)
            ' processing sql filters
            Try
                ' Filters that don't contain Text36, compared in lower case, are left unchanged.
                If (SQLFilter.ToLower.Contains(StringTable.Text36())) Then
                    Dim rgxValue As New Regex(StringTable.Text37())
                    ' Matches is evaluated once on the original text, so reassigning SQLFilter
                    ' inside the loop doesn't change what is iterated.
                    For Each filterMatch As Match In rgxValue.Matches(SQLFilter)
                        Dim fieldData As String = filterMatch.Value.TrimStart("{"c).TrimEnd("}"c).TrimStart("~"c).TrimEnd("~"c)
                        ' GET I(fieldData), M(MaxLen), D(Dec) y FVal
                        fieldData = fieldData.Substring(fieldData.IndexOf(StringTable.Text38()) + 1)
                        ' CType from a string to DbType goes through an integer conversion, so the
                        ' segment must be numeric. For example, "16" gives DbType.String, and
                        ' non-numeric text throws and is wrapped below.
                        Dim fieldType As DbType = CType(fieldData.Substring(0, fieldData.IndexOf(StringTable.Text38())), DbType)
                        fieldData = fieldData.Substring(fieldData.IndexOf(StringTable.Text38()) + 1)
                        fieldData = fieldData.Substring(fieldData.IndexOf(StringTable.Text38()) + 1)

                        Dim fieldValue As String = fieldData
                        ' Replace swaps every occurrence of this placeholder text, so a later
                        ' identical match finds nothing left to replace.
                        SQLFilter = SQLFilter.Replace(filterMatch.Value, FormatField(fieldType, fieldValue, True, True, StringTable.Text6()))
                    Next
                End If
            Catch ex As Exception
                Throw New InvalidOperationException(StringTable.Text39(), ex)
            End Try
        End Sub

        ''' <summary>
        ''' Always exports PDF, whatever report mode was chosen. The Finally disposes the document
        ''' even on success, while Report.ReportDoc still refers to the disposed object, so the
        ''' instance can't be exported again.
        ''' </summary>
        Public Shared Function GetReportStream(ByVal Report As CrystalReportDocument) As IO.Stream
            Dim doc As CrystalDecisions.CrystalReports.Engine.ReportDocument = Report.ReportDoc
            Try
                Return doc.ExportToStream(ExportFormatType.PortableDocFormat)
            Catch ex As Exception
                Throw New InvalidOperationException(StringTable.Text40(), ex)
            Finally
                If (Not IsNothing(doc)) Then
                    doc.Dispose()
                    doc = Nothing
                End If
            End Try
        End Function


    End Class

End Namespace
