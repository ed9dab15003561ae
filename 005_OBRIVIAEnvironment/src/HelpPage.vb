' Holds one help page's data behind read-only properties; the Friend backing fields can be set
' only from inside the assembly, and HelpPageCollection.LoadHelpPages fills them by copying each
' stored-procedure row into them.
Imports OBRIVIA.Utilities
Imports OBRIVIA.Exceptions
Imports OBRIVIA.Data
Imports OBRIVIA.Localization


''' <summary>
''' Represent a help page object
''' </summary>
''' <remarks></remarks>
<System.Serializable()> _
Public Class HelpPage
    ''' <summary>
    ''' HelpPageCollection also uses this value as the key under which it stores the page.
    ''' </summary>
    Friend HelpIdValue As String
    Friend TitleValue As String
    ''' <summary>
    ''' Holds the text after the loader has passed it through Translator.TranslateMarker, not the
    ''' raw column value.
    ''' </summary>
    Friend HtmlTextValue As String
    Friend TargetIdValue As String
    Friend ExternalUrlValue As String
    Friend OrderValue As Integer
    Friend IconClassValue As String
    Friend ImagePathValue As String

    Public ReadOnly Property HelpId() As String
        Get
            Return HelpIdValue
        End Get
    End Property

    Public ReadOnly Property Title() As String
        Get
            Return TitleValue
        End Get
    End Property

    Public ReadOnly Property HTMLText() As String
        Get
            Return HtmlTextValue
        End Get
    End Property

    Public ReadOnly Property TargetId() As String
        Get
            Return TargetIdValue
        End Get
    End Property

    Public ReadOnly Property ExternalUrl() As String
        Get
            Return ExternalUrlValue
        End Get
    End Property

    Public ReadOnly Property Order() As Integer
        Get
            Return OrderValue
        End Get
    End Property

    Public ReadOnly Property IconClass() As String
        Get
            Return IconClassValue
        End Get
    End Property

    Public ReadOnly Property ImagePath() As String
        Get
            Return ImagePathValue
        End Get
    End Property

End Class
