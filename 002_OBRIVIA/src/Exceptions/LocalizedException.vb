' Translates an exception's message and title into the current language through the Exceptions
' area, and logs each exception as it is built. ThrowLocalizedException either rethrows an
' exception unchanged or wraps it. Every constructor passes translated text to the base
' constructor, sets any extra fields and then calls LogError, so the log sees the finished
' message.
Option Explicit On

Imports OBRIVIA.Utilities.General
Imports OBRIVIA.Localization
Imports StringTables

Namespace Exceptions

    <Serializable()>
    Public Class LocalizedException
        Inherits Exception

        ''' <summary>
        ''' Members take their declared order as values, so Warning is 0 and is what an unset
        ''' SeverityTypes holds. That is why the Severity field and the optional parameters name
        ''' Error explicitly.
        ''' </summary>
        Public Enum SeverityTypes
            [Warning]
            Security
            [Error]
            Additional
            Code
            Critic
            Critical
            Ealert
            Exception
            Exclamation
            Fault
            High
            Information
            [Private]
            SecurityError
            Severe
            eError
        End Enum

        ''' <summary>
        ''' Always throws. An exception whose runtime type name equals the string-table name goes
        ''' out unchanged; anything else is wrapped with the given severity and title.
        ''' </summary>
        Public Shared Sub ThrowLocalizedException(ByVal Exception As Exception, Optional ByVal Severity As SeverityTypes = SeverityTypes.Error, Optional ByVal Title As String = Nothing)

            If Exception.GetType.Name = StringTable.GetString00() Then
                Throw Exception
            Else
                Throw New LocalizedException(Exception, Severity, Title)
            End If

        End Sub

        Public Severity As SeverityTypes = SeverityTypes.Error
        Public Title As String

        Public Sub New(InnerException As Exception, Optional ByVal Severity As SeverityTypes = SeverityTypes.Error, Optional ByVal Title As String = Nothing)

            MyBase.New(New Translator().Translate(InnerException.Message, eTranslation_Areas.Exceptions), InnerException)
            Me.Title = New Translator().Translate(Title, eTranslation_Areas.Exceptions)
            Me.Severity = Severity

            LogError()

        End Sub

        Public Sub New(InnerException As Exception, ByVal Message As String, Optional ByVal Severity As SeverityTypes = SeverityTypes.Error, Optional ByVal Title As String = Nothing)

            MyBase.New(New Translator().Translate(Message, eTranslation_Areas.Exceptions), InnerException)
            Me.Title = New Translator().Translate(Title, eTranslation_Areas.Exceptions)
            Me.Severity = Severity

            LogError()

        End Sub

        Public Sub New(ByVal Message As String, Optional ByVal Severity As SeverityTypes = SeverityTypes.Error, Optional ByVal Title As String = Nothing)

            MyBase.New(New Translator().Translate(Message, eTranslation_Areas.Exceptions))
            Me.Title = New Translator().Translate(Title, eTranslation_Areas.Exceptions)
            Me.Severity = Severity

            LogError()

        End Sub

        ''' <summary>
        ''' Formats before translating, so the lookup key is the finished text: "Item {0} missing"
        ''' with Args {"7"} is looked up as "Item 7 missing". Title stays Nothing and Severity keeps
        ''' the field default Error.
        ''' </summary>
        Public Sub New(ByVal Message As String, ParamArray Args As String())

            MyBase.New(New Translator().Translate(String.Format(Message, Args), eTranslation_Areas.Exceptions))
            LogError()

        End Sub

        Public Sub New(ByVal InnerException As Exception, ByVal Message As String, ParamArray Args As String())

            MyBase.New(New Translator().Translate(String.Format(Message, Args), eTranslation_Areas.Exceptions), InnerException)
            LogError()

        End Sub

        ''' <summary>
        ''' Used only in the constructors to log the exception.
        ''' </summary>
        Private Sub LogError()
            ' The empty catch keeps a logging failure from escaping a constructor, where it would
            ' replace the exception being built.
            Try
                Util.LogError(Me.ToString, StringTable.GetString01())
            Catch ex As Exception
            End Try
        End Sub

    End Class

End Namespace
