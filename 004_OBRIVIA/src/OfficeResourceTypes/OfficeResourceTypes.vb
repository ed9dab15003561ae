Option Explicit On
Option Strict On

Imports System.Collections.Generic

Namespace OfficeResourceTypes
''' <summary>
''' Each auto-property keeps its value in a hidden field named after the property with a leading
''' underscore, and binary serialization records those field names. Renaming or removing a property
''' therefore stops older saved data from loading. A serializer that maps by property name sees the
''' camelCase spelling exactly as written. All lists start as Nothing, and birthday and the
''' timestamps are Nothing when unknown rather than a default date.
''' </summary>
<Serializable>
Public Class Contact
  ''' <summary>
  ''' The name of the contact's assistant.
  ''' </summary>
  Public Property assistantName As String

  ''' <summary>
  ''' The contact's birthday.
  ''' </summary>
  Public Property birthday As DateTimeOffset?

  ''' <summary>
  ''' The contact's business address.
  ''' </summary>
  Public Property businessAddress As PhysicalAddress

  ''' <summary>
  ''' The contact's business home page.
  ''' </summary>
  Public Property businessHomePage As String

  ''' <summary>
  ''' The contact's business phone numbers.
  ''' </summary>
  Public Property businessPhones As List(Of String)

  ''' <summary>
  ''' The categories associated with the contact.
  ''' </summary>
  Public Property categories As List(Of String)

  ''' <summary>
  ''' The version of the contact object.
  ''' </summary>
  Public Property changeKey As String

  ''' <summary>
  ''' The names of the contact's children.
  ''' </summary>
  Public Property children As List(Of String)

  ''' <summary>
  ''' The name of the contact's company.
  ''' </summary>
  Public Property companyName As String

  ''' <summary>
  ''' The timestamp of when the contact was created.
  ''' </summary>
  Public Property createdDateTime As DateTimeOffset?

  ''' <summary>
  ''' The contact's department.
  ''' </summary>
  Public Property department As String

  ''' <summary>
  ''' The contact's display name.
  ''' </summary>
  Public Property displayName As String

  ''' <summary>
  ''' The contact's email addresses.
  ''' </summary>
  Public Property emailAddresses As List(Of EmailAddress)

  ''' <summary>
  ''' The name the contact is filed under.
  ''' </summary>
  Public Property fileAs As String

  ''' <summary>
  ''' The contact's generation.
  ''' </summary>
  Public Property generation As String

  ''' <summary>
  ''' The contact's given name.
  ''' </summary>
  Public Property givenName As String

  ''' <summary>
  ''' The contact's home address.
  ''' </summary>
  Public Property homeAddress As PhysicalAddress

  ''' <summary>
  ''' The contact's home phone numbers.
  ''' </summary>
  Public Property homePhones As List(Of String)

  ''' <summary>
  ''' The contact's unique identifier.
  ''' </summary>
  Public Property id As String

  ''' <summary>
  ''' The contact's instant messaging (IM) addresses.
  ''' </summary>
  Public Property imAddresses As List(Of String)

  ''' <summary>
  ''' The contact's initials.
  ''' </summary>
  Public Property initials As String

  ''' <summary>
  ''' The contact's job title.
  ''' </summary>
  Public Property jobTitle As String

  ''' <summary>
  ''' The timestamp of when the contact was last modified.
  ''' </summary>
  Public Property lastModifiedDateTime As DateTimeOffset?

  ''' <summary>
  ''' The name of the contact's manager.
  ''' </summary>
  Public Property manager As String

  ''' <summary>
  ''' The contact's middle name.
  ''' </summary>
  Public Property middleName As String

  ''' <summary>
  ''' The contact's mobile phone number.
  ''' </summary>
  Public Property mobilePhone As String

  ''' <summary>
  ''' The contact's nickname.
  ''' </summary>
  Public Property nickName As String

  ''' <summary>
  ''' The location where the contact's office is located.
  ''' </summary>
  Public Property officeLocation As String

  ''' <summary>
  ''' The contact's other address.
  ''' </summary>
  Public Property otherAddress As PhysicalAddress

  ''' <summary>
  ''' The ID of the contact's parent folder.
  ''' </summary>
  Public Property parentFolderId As String

  ''' <summary>
  ''' The user's notes about the contact.
  ''' </summary>
  Public Property personalNotes As String

  ''' <summary>
  ''' The contact's profession.
  ''' </summary>
  Public Property profession As String

  ''' <summary>
  ''' The name of the contact's spouse/partner.
  ''' </summary>
  Public Property spouseName As String

  ''' <summary>
  ''' The contact's surname.
  ''' </summary>
  Public Property surname As String

  ''' <summary>
  ''' The contact's title.
  ''' </summary>
  Public Property title As String

  ''' <summary>
  ''' The phonetic Japanese company name of the contact.
  ''' </summary>
  Public Property yomiCompanyName As String

  ''' <summary>
  ''' The phonetic Japanese given name (first name) of the contact.
  ''' </summary>
  Public Property yomiGivenName As String

  ''' <summary>
  ''' The phonetic Japanese surname (last name) of the contact.
  ''' </summary>
  Public Property yomiSurname As String

End Class

''' <summary>
''' Every part is free text and any of them may be Nothing. An instance whose properties are all
''' Nothing is still different from a Nothing reference on the owning contact, so test both when
''' deciding whether an address is present.
''' </summary>
<Serializable>
Public Class PhysicalAddress
  ''' <summary>
  ''' The city.
  ''' </summary>
  Public Property city As String

  ''' <summary>
  ''' The country or region.
  ''' </summary>
  Public Property countryOrRegion As String

  ''' <summary>
  ''' The postal code.
  ''' </summary>
  Public Property postalCode As String

  ''' <summary>
  ''' The state.
  ''' </summary>
  Public Property state As String

  ''' <summary>
  ''' The street.
  ''' </summary>
  Public Property street As String

End Class

''' <summary>
''' name and address are set independently, so either may be Nothing, and the address is not checked
''' for format. Contact and Attendee both use this type, so a change here affects both records.
''' </summary>
<Serializable>
Public Class EmailAddress
  ''' <summary>
  ''' The email address.
  ''' </summary>
  Public Property address As String

  ''' <summary>
  ''' The display name of the person or entity.
  ''' </summary>
  Public Property name As String

End Class

''' <summary>
''' The flags and reminderMinutesBeforeStart are plain Boolean and Integer, so a value missing from
''' incoming data reads as False or 0 and cannot be told apart from one that was set; only the
''' timestamps are nullable. Every list and object property starts as Nothing, so test it before
''' enumerating or adding. Binary serialization of this class also needs each referenced type, such
''' as Location, Recipient and PatternedRecurrence, to be serializable, or it throws. End is
''' bracketed because it is a Visual Basic keyword.
''' </summary>
<Serializable>
Public Class OfficeEvent
  ''' <summary>
  ''' true if the organizer wants guests to propose another time to meet when they respond; otherwise, false.
  ''' </summary>
  Public Property allowNewTimeProposals As Boolean

  ''' <summary>
  ''' The collection of attendees for the event.
  ''' </summary>
  Public Property attendees As List(Of Attendee)

  ''' <summary>
  ''' The body of the message associated with the event. It can be in HTML or text format.
  ''' </summary>
  Public Property body As ItemBody

  ''' <summary>
  ''' The preview of the message associated with the event. It's in text format.
  ''' </summary>
  Public Property bodyPreview As String

  ''' <summary>
  ''' The categories associated with the event.
  ''' </summary>
  Public Property categories As List(Of String)

  ''' <summary>
  ''' The version of the event object.
  ''' </summary>
  Public Property changeKey As String

  ''' <summary>
  ''' The event creation time.
  ''' </summary>
  Public Property createdDateTime As DateTimeOffset?

  ''' <summary>
  ''' The date, time, and time zone that the event ends. By default, the end time is in UTC.
  ''' </summary>
  Public Property [end] As DateTimeTimeZone

  ''' <summary>
  ''' true if the event has attachments; otherwise, false.
  ''' </summary>
  Public Property hasAttachments As Boolean

  ''' <summary>
  ''' A unique identifier for an event across calendars. This ID is different for each occurrence in a recurring series. Read-only.
  ''' </summary>
  Public Property iCalUId As String

  ''' <summary>
  ''' The event identifier. Read-only.
  ''' </summary>
  Public Property id As String

  ''' <summary>
  ''' The importance of the event.
  ''' </summary>
  Public Property importance As String

  ''' <summary>
  ''' true if the event lasts all day; otherwise, false. If true, the start and end times in the start and end properties should be set to midnight and are in UTC.
  ''' </summary>
  Public Property isAllDay As Boolean

  ''' <summary>
  ''' true if the event has been canceled; otherwise, false.
  ''' </summary>
  Public Property isCancelled As Boolean

  ''' <summary>
  ''' Indicates whether the event is an online meeting.
  ''' </summary>
  Public Property isOnlineMeeting As Boolean

  ''' <summary>
  ''' true if the signed-in user is the organizer of the event; otherwise, false.
  ''' </summary>
  Public Property isOrganizer As Boolean

  ''' <summary>
  ''' Set to true if an alert is set to remind the user of the event; otherwise, set to false. When true, an alert appears in the rendering of the event; use this property to identify whether to display the event's reminders in your app.
  ''' </summary>
  Public Property isReminderOn As Boolean

  ''' <summary>
  ''' The timestamp of when the event was last modified.
  ''' </summary>
  Public Property lastModifiedDateTime As DateTimeOffset?

  ''' <summary>
  ''' The location of the event.
  ''' </summary>
  Public Property location As Location

  ''' <summary>
  ''' The locations where the event is held or attended from. The location and locations properties always correspond with each other. If you update the location property, any prior locations in the locations collection would be removed and replaced by the new location value.
  ''' </summary>
  Public Property locations As List(Of Location)

  ''' <summary>
  ''' Add this information to your event only when you're scheduling an Microsoft Teams online meeting; it must contain a conferenceId property, which contains the conference ID allocated by the bridge, and an organizerMeetingInfo object. By "scheduling", (1) the attendees are sent the joining information in the event invite, and (2) calendar entries are created in the invitees' and organizer's calendar in Outlook clients or OWA, that is, the Microsoft Team meeting is "scheduled". You don't need to specify a phoneNumbers collection in organizerMeetingInfo. In a reply to onlineMeetingInfo changed event, which is generated after you accept an event invitation with onlineMeeting instance, a phoneNumbers collection is present in the organizerMeetingInfo of onlineMeeting instance.
  ''' </summary>
  Public Property onlineMeeting As OnlineMeetingInfo

  ''' <summary>
  ''' Represents the online meeting service provider. The possible values are: unknown, skypeForBusiness, skypeForConsumer, and teamsForBusiness.
  ''' </summary>
  Public Property onlineMeetingProvider As String

  ''' <summary>
  ''' The join URL of the scheduled online meeting.
  ''' </summary>
  Public Property onlineMeetingUrl As String

  ''' <summary>
  ''' The organizer of the event.
  ''' </summary>
  Public Property organizer As Recipient

  ''' <summary>
  ''' This property is used in old style recurring events. For those recurring events, the end time must be on the same calendar date as the end date of each occurrence; and the time zone should be the same as that of the start.
  ''' </summary>
  Public Property originalEndTimeZone As String

  ''' <summary>
  ''' The Timestamp type represents the date and time information using ISO 8601 format and is always in UTC time. For example, midnight UTC on Jan 1, 2014 would look like this: '2014-01-01T00:00:00Z'.
  ''' </summary>
  Public Property originalStart As DateTimeOffset?

  ''' <summary>
  ''' This property shows the time zone of the original start. It supports old style of recurring events, where start time is on the same calendar date as the start date of the first occurrence. Most clients should ignore this for new style recurring events.
  ''' </summary>
  Public Property originalStartTimeZone As String

  ''' <summary>
  ''' The recurrence pattern for the event.
  ''' </summary>
  Public Property recurrence As PatternedRecurrence

  ''' <summary>
  ''' The number of minutes before the event start time that the reminder alert occurs.
  ''' </summary>
  Public Property reminderMinutesBeforeStart As Integer

  ''' <summary>
  ''' Set to true if the event organizer would like a response when someone responds to the event invitation.
  ''' </summary>
  Public Property responseRequested As Boolean

  ''' <summary>
  ''' The type of response sent in reply to the event invitation.
  ''' </summary>
  Public Property responseStatus As ResponseStatus

  ''' <summary>
  ''' The possible values are: normal, personal, private, confidential.
  ''' </summary>
  Public Property sensitivity As String

  ''' <summary>
  ''' The ID of the series master item, if this event is part of a recurring series.
  ''' </summary>
  Public Property seriesMasterId As String

  ''' <summary>
  ''' The status of the event.
  ''' </summary>
  Public Property showAs As String

  ''' <summary>
  ''' The date, time and time zone the event starts. By default, the start time is in UTC.
  ''' </summary>
  Public Property start As DateTimeTimeZone

  ''' <summary>
  ''' Return the subject of the event.
  ''' </summary>
  Public Property subject As String

  ''' <summary>
  ''' A custom identifier specified by a client app for the server to avoid redundant POST operations in case of client retries to create the same event. This is useful when low network connectivity causes the client to time out before it can receive a 201 Created response from the server as a result of a successful POST operation. The idempotency identifier has to be unique for each event creation attempt from the client.
  ''' </summary>
  Public Property transactionId As String

  ''' <summary>
  ''' The event type. Possible values are: singleInstance, occurrence, exception, seriesMaster.
  ''' </summary>
  Public Property type As String

  ''' <summary>
  ''' The URL to open the event in Outlook on the web.
  ''' </summary>
  Public Property webLink As String

End Class

''' <summary>
''' The emailAddress property is the only thing that identifies an attendee, and both status and
''' proposedNewTime may be Nothing. The attendees list of an event does not prevent the same address
''' from appearing twice.
''' </summary>
<Serializable>
Public Class Attendee
  ''' <summary>
  ''' The attendee's name and email address.
  ''' </summary>
  Public Property emailAddress As EmailAddress

  ''' <summary>
  ''' The proposed alternate meeting time.
  ''' </summary>
  Public Property proposedNewTime As TimeSlot

  ''' <summary>
  ''' The attendee's response (none, accepted, declined, etc.) for the event and the date and time it responded.
  ''' </summary>
  Public Property status As ResponseStatus

  ''' <summary>
  ''' The type of attendee. The possible values are: required, optional, resource. You can't modify the value of the 'type' property of an attendee in order to change a resource from optional to required or vice versa
  ''' </summary>
  Public Property type As String

End Class

''' <summary>
''' Nothing here makes start come before end or requires both ends to use the same zone, so compare
''' them only after resolving each to an instant. For example, a start of 09:00 in Pacific Standard
''' Time (UTC-8) is 17:00 UTC, so pairing it with an end of 17:00 UTC gives a slot of zero length.
''' </summary>
<Serializable>
Public Class TimeSlot
  ''' <summary>
  ''' The date, time, and time zone that the time slot ends.
  ''' </summary>
  Public Property [end] As DateTimeTimeZone

  ''' <summary>
  ''' The date, time, and time zone that the time slot starts.
  ''' </summary>
  Public Property start As DateTimeTimeZone

End Class

''' <summary>
''' The instant is stored as text with no UTC offset, so it is known only together with timeZone,
''' and the two must always be copied and compared as a pair. Parsing dateTime alone in .NET gives a
''' DateTime of unspecified kind, not a point in time. Nothing here checks the text format or the
''' zone name.
''' </summary>
<Serializable>
Public Class DateTimeTimeZone
  ''' <summary>
  ''' A single point of time in a combined date and time representation. For example "2020-09-04T14:36:28.9902569" Format should use what is defined in ISO8601.
  ''' </summary>
  Public Property dateTime As String

  ''' <summary>
  ''' Represents a time zone, for example, "Pacific Standard Time".
  ''' </summary>
  ''' <remarks>Optional. Default is UTC.</remarks>
  Public Property timeZone As String

End Class

''' <summary>
''' contentType is free text and is not checked against content. Read it before treating content as
''' HTML, and be ready for either property to be Nothing.
''' </summary>
<Serializable>
Public Class ItemBody
  ''' <summary>
  ''' The text content. Default is an empty string.
  ''' </summary>
  Public Property content As String

  ''' <summary>
  ''' The type of the content. Possible values are html and text.
  ''' </summary>
  Public Property contentType As String

End Class
End Namespace
