' Plain serializable data holders for calendar-style resources: a location with coordinates,
' online meeting details with a list of phones, a recipient, a recurrence built from a pattern
' plus a range, and a response status. The classes hold only auto-properties, with no validation
' or behaviour. They nest by reference, so one object graph can be serialized whole. Option Strict
' Off lets code in this file use implicit narrowing conversions and late binding.
Option Explicit On
Option Strict Off

Namespace OfficeResourceTypes
    ''' <summary>
    ''' Formatters that honour Serializable walk the whole graph, so the PhysicalAddress and
    ''' OutlookGeoCoordinates held here must be serializable as well.
    ''' </summary>
    <System.Serializable()> _
    Public Class Location
        Public Property address As PhysicalAddress
        Public Property coordinates As OutlookGeoCoordinates
        Public Property displayName As String
        Public Property locationEmailAddress As String
        Public Property locationUri As String
        Public Property locationType As String
        Public Property uniqueId As String
        Public Property uniqueIdType As String
    End Class

    <System.Serializable()> _
    Public Class OutlookGeoCoordinates
        Public Property accuracy As Double
        Public Property altitude As Double
        Public Property altitudeAccuracy As Double
        Public Property latitude As Double
        Public Property longitude As Double
    End Class

    <System.Serializable()> _
    Public Class OnlineMeetingInfo
        Public Property conferenceId As String
        Public Property joinUrl As String
        ''' <summary>
        ''' The list starts as Nothing, so a caller must assign one before adding phones.
        ''' </summary>
        Public Property phones As List(Of OBRIVIA.OfficeResourceTypes.Phone)
        Public Property quickDial As String
        Public Property tollFreeNumbers As String
        Public Property tollNumber As String
    End Class

    <System.Serializable()> _
    Public Class Phone
        Public Property number As String
        Public Property type As String
    End Class

    <System.Serializable()> _
    Public Class Recipient
        Public Property emailAddress As EmailAddress
    End Class

    <System.Serializable()> _
    Public Class PatternedRecurrence
        Public Property pattern As RecurrencePattern
        Public Property range As RecurrenceRange
    End Class

    <System.Serializable()> _
    Public Class RecurrencePattern
        ''' <summary>
        ''' Unset Integer members read as 0, so a zero cannot be told apart from a missing value.
        ''' </summary>
        Public Property dayOfMonth As Integer
        Public Property daysOfWeek As List(Of DayOfWeek)
        Public Property firstDayOfWeek As DayOfWeek
        Public Property index As String
        Public Property interval As Integer
        Public Property month As Integer
        Public Property type As String
    End Class

    <System.Serializable()> _
    Public Class RecurrenceRange
        ''' <summary>
        ''' Non-nullable dates read as DateTime.MinValue when never set.
        ''' </summary>
        Public Property endDate As DateTime
        Public Property numberOfOccurrences As Integer
        Public Property recurrenceTimeZone As String
        Public Property startDate As DateTime
        Public Property type As String
    End Class

    <System.Serializable()> _
    Public Class ResponseStatus
        Public Property response As String
        ''' <summary>
        ''' Being Nullable, a missing response time stays Nothing instead of taking a default date.
        ''' </summary>
        Public Property time As System.Nullable(Of DateTimeOffset)
    End Class

End Namespace
