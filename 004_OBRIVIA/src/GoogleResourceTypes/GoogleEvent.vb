' A serializable event record that holds an event's text fields, times, attendees, reminders and
' flags as plain properties. Its one method, Clone, copies the record through MemberwiseClone, so
' the copy is shallow.
Imports System.Xml.Serialization
Namespace GoogleResourceTypes
<Serializable> Public Class GoogleEvent
    Public Property IdElvavel As String
    Public Property kind As String
    Public Property etag As String
    Public Property id As String
    Public Property status As String
    Public Property htmlLink As String
    Public Property created As String
    Public Property updated As String
    Public Property summary As String
    Public Property description As String
    Public Property location As String
    Public Property colorId As String
    Public Property creator As Creator
    Public Property organizer As Organizer
    Public Property start As StartEvent
    ''' <summary>
    ''' End is a reserved word in Visual Basic, so the property name is bracketed as an escaped
    ''' identifier, as is date in Birthday.
    ''' </summary>
    Public Property [end] As EndEvent
    Public Property endTimeUnspecified As Boolean
    Public Property recurrence As List(Of String)
    Public Property recurringEventId As String
    Public Property originalStartTime As OriginalStartTime
    Public Property transparency As String
    Public Property visibility As String
    Public Property iCalUID As String
    Public Property sequence As Integer
    Public Property attendees As List(Of Attendee)
    Public Property attendeesOmitted As Boolean
    Public Property hangoutLink As String
    Public Property conferenceData As ConferenceData
    Public Property gadget As Gadget
    Public Property anyoneCanAddSelf As Boolean
    Public Property guestsCanInviteOthers As Boolean
    Public Property guestsCanModify As Boolean
    Public Property guestsCanSeeOtherGuests As Boolean
    Public Property privateCopy As Boolean
    Public Property locked As Boolean
    Public Property reminders As Reminders
    Public Property source As Source
    Public Property attachments As List(Of Attachment)
    Public Property eventType As String
    ''' <summary>
    ''' Value-typed members such as sequence and the Boolean flags are copied on their own, but
    ''' reference-typed members are shared. Assigning clone.summary = "x" leaves the original's
    ''' summary alone, yet clone.attendees.Add(a) also grows the original's list, and editing
    ''' clone.start changes the original's start.
    ''' </summary>
    Public Function Clone() As GoogleEvent
        Return DirectCast(Me.MemberwiseClone, GoogleEvent)
    End Function
End Class
End Namespace
