' Loads one mail account's connection settings from the database by account id through a stored
' procedure and exposes them as properties. Any failure while loading surfaces as a
' LocalizedException.
Option Explicit On

Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Data
Imports OBRIVIA.Exceptions
Imports Resources

Namespace Security

<Serializable> Public Class EmailAccount
    Public Property MailAccountId As String
    Public Property Account As String
    Public Property UserName As String
    Public Property VisibleName As String
    Public Property PopImapHost As String
    Public Property SMTPHost As String
    Public Property MailPassword As String
    Public Property SMTPPort As Integer
    Public Property PopImapPort As Integer
    Public Property UseSSL As Boolean
    Public Property UseTLS As Boolean
    Public Property UseSTARTTLS As Boolean
    Public Property MailAccountEndpointId As String
    Public Property AuthTypeId As String

    ''' <summary>
    ''' Reads only the first returned row. Ports and the SSL/TLS flags are cast directly, so a null
    ''' in those columns throws. Endpoint, auth type and STARTTLS are read only when the result has
    ''' those columns; otherwise they keep Nothing and False.
    ''' </summary>
    Public Sub New(MailAccountId As String)
        Dim d As DataManager = Nothing
        Try
            Dim dt As New DataTable
            Dim cl As New BaseCollection
            d = New DataManager(StringTable.GetString1(), False, Nothing)
            cl.Add(StringTable.GetString187(), MailAccountId)
            If d.ExecuteStoredResult(StringTable.GetString190(), cl, dt) Then
                If dt.Rows.Count > 0 Then
                    Dim r As DataRow = dt.Rows(0)
                    Me.MailAccountId = r.Item(StringTable.GetString187()).ToString
                    Me.Account = r.Item(StringTable.GetString191()).ToString
                    Me.UserName = r.Item(StringTable.GetString15()).ToString
                    Me.VisibleName = r.Item(StringTable.GetString192()).ToString
                    Me.PopImapHost = r.Item(StringTable.GetString193()).ToString
                    Me.SMTPHost = r.Item(StringTable.GetString194()).ToString
                    Me.MailPassword = r.Item(StringTable.GetString195()).ToString
                    Me.SMTPPort = CType(r.Item(StringTable.GetString196()), Integer)
                    Me.PopImapPort = CType(r.Item(StringTable.GetString197()), Integer)
                    Me.UseSSL = CType(r.Item(StringTable.GetString198()), Boolean)
                    Me.UseTLS = CType(r.Item(StringTable.GetString199()), Boolean)
                    If dt.Columns.Contains(StringTable.GetString200()) Then
                        Me.MailAccountEndpointId = r.Item(StringTable.GetString200()).ToString
                    End If
                    If dt.Columns.Contains(StringTable.GetString201()) Then
                        Me.AuthTypeId = r.Item(StringTable.GetString201()).ToString
                    End If
                    If dt.Columns.Contains(StringTable.GetString202()) Then
                        Me.UseSTARTTLS = CType(r.Item(StringTable.GetString202()), Boolean)
                    End If
                Else
                    ' This and the failed-call exception below are both caught by the outer Catch.
                    ' Callers therefore always receive a Fault-severity LocalizedException with
                    ' the specific one as its inner exception.
                    Throw New LocalizedException(StringTable.GetString203(), MailAccountId)
                End If
            Else
                Throw New LocalizedException(StringTable.GetString204(), MailAccountId, d.LastException.Message)
            End If
        Catch ex As Exception
            Throw New LocalizedException(ex, StringTable.GetString205(), LocalizedException.SeverityTypes.Fault, Nothing)
        Finally
            ' Closes the data manager whether loading succeeded or threw. d stays Nothing if its
            ' constructor failed, hence the check.
            If d IsNot Nothing Then d.Close()
        End Try


    End Sub
End Class

End Namespace
