' Plain data classes with public auto-properties and no logic, shaped like the JSON of a calendar
' event and its nested parts. The lower camel case names let a name-matching serializer fill or
' write them without mapping attributes. Nesting comes only from property types: ConferenceData
' holds a CreateRequest, a list of EntryPoint and a ConferenceSolution, and Reminders holds a list
' of Override. Every class is marked Serializable, so whole object graphs can go through runtime
' serialization.
Namespace GoogleResourceTypes

    <Serializable()>
    Public Class Creator
        Public Property id As String
        Public Property email As String
        Public Property displayName As String
        ''' <summary>
        ''' Boolean, so an absent value reads as False rather than unknown.
        ''' </summary>
        Public Property self As Boolean
    End Class

    <Serializable()>
    Public Class Organizer
        Public Property id As String
        Public Property email As String
        Public Property displayName As String
        Public Property self As Boolean
    End Class

    <Serializable()>
    Public Class StartEvent
        ''' <summary>
        ''' Brackets are needed because Date is a VB keyword. They keep the member name exactly
        ''' "date". The value stays a String, so no parsing or time zone conversion happens here.
        ''' </summary>
        Public Property [date] As String
        Public Property dateTime As String
        Public Property timeZone As String
    End Class

    <Serializable()>
    Public Class EndEvent
        Public Property [date] As String
        Public Property dateTime As String
        Public Property timeZone As String
    End Class

    <Serializable()>
    Public Class OriginalStartTime
        Public Property [date] As String
        Public Property dateTime As String
        Public Property timeZone As String
    End Class


    <Serializable()>
    Public Class Attendee
        Public Property id As String
        Public Property email As String
        Public Property displayName As String
        Public Property organizer As Boolean
        Public Property self As Boolean
        Public Property resource As Boolean
        ''' <summary>
        ''' Bracketed because Optional is a VB keyword.
        ''' </summary>
        Public Property [optional] As Boolean
        Public Property responseStatus As String
        Public Property comment As String
        ''' <summary>
        ''' Integer defaults to 0 when the value is not set.
        ''' </summary>
        Public Property additionalGuests As Integer
    End Class

    <Serializable()>
    Public Class ConferenceSolutionKey
        Public Property type As String
    End Class

    <Serializable()>
    Public Class Status
        Public Property statusCode As String
    End Class

    <Serializable()>
    Public Class CreateRequest
        Public Property requestId As String
        Public Property conferenceSolutionKey As ConferenceSolutionKey
        Public Property status As Status
    End Class

    <Serializable()>
    Public Class EntryPoint
        Public Property entryPointType As String
        Public Property uri As String
        Public Property label As String
        Public Property pin As String
        Public Property accessCode As String
        Public Property meetingCode As String
        Public Property passcode As String
        Public Property password As String
    End Class

    <Serializable()>
    Public Class Key
        Public Property type As String
    End Class

    <Serializable()>
    Public Class ConferenceSolution
        Public Property key As Key
        Public Property name As String
        Public Property iconUri As String
    End Class

    ''' <summary>
    ''' Object-valued properties start as Nothing, and the entryPoints list is never created here,
    ''' so callers must allocate it before adding.
    ''' </summary>
    <Serializable()>
    Public Class ConferenceData
        'CreateRequest
        Public Property createRequest As CreateRequest
        'EntryPoint
        Public Property entryPoints As List(Of EntryPoint)
        Public Property conferenceSolution As ConferenceSolution
        Public Property conferenceId As String
        Public Property signature As String
        Public Property notes As String
    End Class

    <Serializable()>
    Public Class Gadget
        Public Property type As String
        Public Property title As String
        Public Property link As String
        Public Property iconLink As String
        Public Property width As Integer
        Public Property height As Integer
        Public Property display As String
    End Class

    <Serializable()>
    Public Class Override
        Public Property method As String
        Public Property minutes As Integer
    End Class

    <Serializable()>
    Public Class Reminders
        Public Property useDefault As Boolean
        ''' <summary>
        ''' Bracketed because Overrides is a VB keyword. The list stays Nothing until assigned.
        ''' </summary>
        Public Property [overrides] As List(Of Override)
    End Class

    <Serializable()>
    Public Class Source
        Public Property url As String
        Public Property title As String
    End Class

    <Serializable()>
    Public Class Attachment
        Public Property fileUrl As String
        Public Property title As String
        Public Property mimeType As String
        Public Property iconLink As String
        Public Property fileId As String
    End Class

End Namespace
