' Serializable classes for an older contact shape in which repeated details have fixed slots
' instead of lists: two emails, two phone numbers, and one each of name, address, organization,
' messaging account and location entry. OldGoogleContact is the root and refers to the smaller
' classes here. It also uses Organization and PhoneNumber, which are defined beside GoogleContact
' in the same namespace. All the types only carry values.
Namespace GoogleResourceTypes
'Se crea una clase por cada objeto que en el formato json contenga subobjetos
'En la clase principal, se debe agregar un objeto de cada subclase

<Serializable> Public Class OldGoogleContact
    Public Property id As String
    Public Property idElvavel As String
    Public Property category As Category
    Public Property content As String
    Public Property link As String
    Public Property title As String
    ''' <summary>
    ''' Only two email addresses fit, and a third has no slot; each property is Nothing until
    ''' assigned.
    ''' </summary>
    Public Property email1 As EmailContact
    Public Property email2 As EmailContact
    Public Property extendedProperty As ExtendedProperty
    ''' <summary>
    ''' deleted defaults to False, so a record built without setting it reads as not deleted.
    ''' </summary>
    Public Property deleted As Boolean
    Public Property im As Im
    Public Property name As Name
    Public Property organization As Organization
    Public Property phoneNumber1 As PhoneNumber
    Public Property phoneNumber2 As PhoneNumber
    Public Property structuredPostalAddress As StructuredPostalAddress
    Public Property where As where
End Class

<Serializable> Public Class Category
    Public Property scheme As String
    Public Property term As String
End Class

<Serializable> Public Class EmailContact
    Public Property address As String
    Public Property displayName As String
    Public Property label As String
    Public Property rel As String
    ''' <summary>
    ''' primary defaults to False, so if no entry is ever flagged, the contact has no primary
    ''' address.
    ''' </summary>
    Public Property primary As Boolean
End Class

<Serializable> Public Class ExtendedProperty
    Public Property name As String
    Public Property value As String
    Public Property realm As String
End Class

<Serializable> Public Class Im
    Public Property address As String
    Public Property label As String
    Public Property rel As String
    Public Property protocol As String
    Public Property primary As Boolean
End Class

<Serializable> Public Class Name
    Public Property givenName As String
    Public Property additionalName As String
    Public Property familyName As String
    Public Property namePrefix As String
    Public Property nameSuffix As String
    Public Property fullName As String
End Class

<Serializable> Public Class StructuredPostalAddress
    Public Property mailClass As String
    Public Property rel As String
    Public Property usage As String
    Public Property primary As Boolean
    Public Property label As String
    Public Property agent As String
    Public Property housename As String
    Public Property street As String
    Public Property pobox As String
    Public Property neighborhood As String
    Public Property city As String
    Public Property subregion As String
    Public Property region As String
    Public Property postcode As String
    Public Property country As String
    Public Property formattedAddress As String
End Class
''' <summary>
''' where is both this type's name and the OldGoogleContact property name; because Visual Basic
''' ignores case, Name and name likewise share one identifier.
''' </summary>
<Serializable> Public Class where
    Public Property label As String
    Public Property rel As String
    Public Property valueString As String
End Class
End Namespace
