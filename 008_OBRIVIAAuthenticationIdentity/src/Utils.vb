Imports Microsoft.AspNet.Identity
Imports OBRIVIA.Utilities
Imports System.Data
Imports System.Data.Common
Imports System.Configuration
Imports System.Web.Configuration
Imports System.Web
Imports OBRIVIA.Utilities.General.Util
Imports OBRIVIA.Caching

''' <summary>
''' Builds the rules for the Identity password validator: built-in defaults overridden by rule rows
''' read from the ApplicationServices database. The result is held in MyCache afterwards, so later
''' calls skip the query. The cache entry is written only after the query and loop finish without an
''' exception. A failure returns the defaults uncached, so the next call queries again.
''' </summary>
Public Class Utils
    Public Shared Function getPasswordValidator() As PasswordValidator
        ' A cached validator is returned as is, so rule changes in the database show only once the
        ' cache entry is gone.
        If MyCache.GetItem(OBRIVIA.Utilities.Constants.PasswordValidator) Is Nothing = False Then
            Return MyCache.GetItem(OBRIVIA.Utilities.Constants.PasswordValidator)
        End If

        ' Configure validation logic for passwords
        Dim lResult As New Microsoft.AspNet.Identity.PasswordValidator With {.RequiredLength = 6, .RequireNonLetterOrDigit = True, .RequireDigit = True, .RequireLowercase = True, .RequireUppercase = True}
        Try
            Dim lConnectionString As ConnectionStringSettings = WebConfigurationManager.ConnectionStrings(Constants.ApplicationServices)
            Using lSQLConnection = OBRIVIA.Utilities.SQL.DbProvider.CreateConnection(lConnectionString)
                Using lCommand = OBRIVIA.Utilities.SQL.DbProvider.CreateCommand(Constants.PasswordValidator_WebApiSelect, lSQLConnection)
                    lSQLConnection.Open()
                    Dim lDataTable As New DataTable()
                    Using reader As DbDataReader = lCommand.ExecuteReader()
                        lDataTable = New DataTable()
                        lDataTable.Load(reader)
                        reader.Close()
                    End Using
                    For Each row As DataRow In lDataTable.Rows
                        ' Each row names one rule through a property of its RuleName value, read
                        ' by CallByName. Names matching no case are skipped, and when a rule
                        ' appears in several rows, the last row wins.
                        Select Case CallByName(row(PasswordValidator_WebApiFields.RuleName), Global.Common.StringTable.GetEntry52(), CallType.Get)
                            Case PasswordValidator_WebApiFieldValues.RequiredLength
                                ' A numeric value replaces the default length, so '8' raises it
                                ' from 6 to 8; a blank or non-numeric value keeps the current
                                ' length.
                                If IsBlank(row(PasswordValidator_WebApiFields.RuleValue)) = False Then
                                    If IsNumeric(row(PasswordValidator_WebApiFields.RuleValue)) = True Then
                                        lResult.RequiredLength = row(PasswordValidator_WebApiFields.RuleValue)
                                    End If
                                End If
                            Case PasswordValidator_WebApiFieldValues.RequireDigit
                                If IsBlank(row(PasswordValidator_WebApiFields.RuleValue)) = False Then
                                    Dim lBool As Boolean
                                    ' Only text that Boolean.TryParse accepts, such as 'True' or
                                    ' 'false', is applied; a value like '1' leaves the flag
                                    ' unchanged.
                                    If Boolean.TryParse(row(PasswordValidator_WebApiFields.RuleValue), lBool) Then
                                        lResult.RequireDigit = row(PasswordValidator_WebApiFields.RuleValue)
                                    End If
                                End If
                            Case PasswordValidator_WebApiFieldValues.RequireLowercase
                                If IsBlank(row(PasswordValidator_WebApiFields.RuleValue)) = False Then
                                    Dim lBool As Boolean
                                    If Boolean.TryParse(row(PasswordValidator_WebApiFields.RuleValue), lBool) Then
                                        lResult.RequireLowercase = row(PasswordValidator_WebApiFields.RuleValue)
                                    End If
                                End If
                            Case PasswordValidator_WebApiFieldValues.RequireNonLetterOrDigit
                                If IsBlank(row(PasswordValidator_WebApiFields.RuleValue)) = False Then
                                    Dim lBool As Boolean
                                    If Boolean.TryParse(row(PasswordValidator_WebApiFields.RuleValue), lBool) Then
                                        lResult.RequireNonLetterOrDigit = row(PasswordValidator_WebApiFields.RuleValue)
                                    End If
                                End If
                            Case PasswordValidator_WebApiFieldValues.RequireUppercase
                                If IsBlank(row(PasswordValidator_WebApiFields.RuleValue)) = False Then
                                    Dim lBool As Boolean
                                    If Boolean.TryParse(row(PasswordValidator_WebApiFields.RuleValue), lBool) Then
                                        lResult.RequireUppercase = row(PasswordValidator_WebApiFields.RuleValue)
                                    End If
                                End If
                        End Select
                    Next
                End Using
            End Using
        Catch myError As Exception
            ' Returns the defaults without caching them, possibly with some rules already applied
            ' from rows read before the failure.
            Return lResult
        End Try
        ' Stored under the same key checked at the top, which is what lets later calls return
        ' early.
        MyCache.AddItem(OBRIVIA.Utilities.Constants.PasswordValidator, lResult, -1)
        Return lResult
    End Function
End Class
