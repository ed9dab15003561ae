' Plain data classes for a contact record and for the request bodies that create and update
' contacts. GoogleContact is the root: each repeatable detail, such as addresses, emails, names or
' phones, is a List of a small class. Birthdays and organizations share ContactDate for their
' dates. GoogleContactCreateRequest wraps each contact in a ContactPerson, while
' GoogleContactUpdateRequest keys contacts by a string and adds update and read masks. No class
' holds logic; callers only set and read the properties.
Namespace GoogleResourceTypes
    ''' <summary>
    ''' Every class reachable from GoogleContact is also marked Serializable, which binary
    ''' serialization needs across the whole object graph, so any new nested type added here must
    ''' carry the attribute too.
    ''' </summary>
    <Serializable>
    Public Class GoogleContact
        Public Overloads Property id As String
        Public Overloads Property idElvavel As String
        Public Property etag As String
        ''' <summary>
        ''' No list property has an initializer, so on a new instance each one is Nothing and
        ''' callers must check before iterating or adding.
        ''' </summary>
        Public Property addresses As List(Of Addresses)
        Public Property biographies As List(Of Biography)
        Public Property birthdays As List(Of Birthday)
        Public Property emailAddresses As List(Of EmailAddress)
        Public Property genders As List(Of Gender)
        Public Property names As List(Of ContactName)
        Public Property nicknames As List(Of Nickname)
        Public Property occupations As List(Of Occupation)
        Public Property organizations As List(Of Organization)
        Public Property phoneNumbers As List(Of PhoneNumber)

    End Class

    <Serializable>
    Public Class Addresses
        Public Property type As String
        Public Property poBox As String
        Public Property streetAddress As String
        Public Property extendedAddress As String
        Public Property city As String
        Public Property region As String
        Public Property postalCode As String
        Public Property country As String
        Public Property countryCode As String

    End Class

    <Serializable>
    Public Class AgeRangeType
        Public Property ageRange As String
    End Class

    <Serializable>
    Public Class Biography
        Public Property value As String
        Public Property contentType As String
    End Class

    <Serializable>
    Public Class Birthday
        Public Property [date] As ContactDate
    End Class

    <Serializable>
    Public Class ContactDate
        ''' <summary>
        ''' The parts are Integer, so an unset part reads as 0; a date with only month 5 and day 12
        ''' set has year 0, the same as if the year was never filled.
        ''' </summary>
        Public Property year As Integer
        Public Property month As Integer
        Public Property day As Integer
    End Class

    <Serializable>
    Public Class EmailAddress
        Public Property value As String
        Public Property type As String
        Public Property displayName As String
    End Class

    <Serializable>
    Public Class Gender
        Public Property value As String
        Public Property addressMeAs As String
    End Class

    <Serializable>
    Public Class ContactName
        Public Property unstructuredName As String
        Public Property familyName As String
        Public Property givenName As String
        Public Property middleName As String
        Public Property honorificPrefix As String
        Public Property honorificSuffix As String
        Public Property phoneticFullName As String
    End Class

    <Serializable>
    Public Class Nickname
        Public Property value As String
        Public Property type As String
    End Class

    <Serializable>
    Public Class Occupation
        Public Property value As String
    End Class

    ''' <summary>
    ''' Organization and PhoneNumber are also property types of OldGoogleContact in this namespace,
    ''' so a change to either class affects both contact shapes.
    ''' </summary>
    <Serializable>
    Public Class Organization
        Public Property type As String
        Public Property startDate As ContactDate
        Public Property endDate As ContactDate
        Public Property current As Boolean
        Public Property name As String
        Public Property department As String
        Public Property title As String
        Public Property jobDescription As String
    End Class

    <Serializable>
    Public Class PhoneNumber
        Public Property value As String
        Public Property type As String
    End Class

    <Serializable>
    Public Class GoogleContactCreateRequest
        ''' <summary>
        ''' Each contact to create gets its own ContactPerson wrapper, so three entries carry three
        ''' GoogleContact objects.
        ''' </summary>
        Public Property contacts As List(Of ContactPerson)
        Public Property readMask As String
    End Class
    <Serializable>
    Public Class GoogleContactUpdateRequest
        ''' <summary>
        ''' Keys must be unique, so adding a second contact under an existing key throws; the
        ''' default comparer is case-sensitive, and the dictionary starts as Nothing.
        ''' </summary>
        Public Property contacts As Dictionary(Of String, GoogleContact)
        Public Property updateMask As String
        Public Property readMask As String
    End Class
    <Serializable>
    Public Class ContactPerson
        Public Property contactPerson As GoogleContact
    End Class

    <Serializable>
    Public Class ContactsResource
        Public Property resourceNames As List(Of String)
    End Class


End Namespace
