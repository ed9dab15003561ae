' Plain data classes describing contacts, email campaigns, transactional emails and contact
' attributes, shaped as property bags for JSON or .NET serialization. Nested shapes are built by
' composition: a campaign or transactional email holds sender, recipient, header and
' message-version objects. Open-ended key/value data is kept in Newtonsoft JObject fields rather
' than typed classes. No class holds logic or validation, so callers must fill every needed
' property before serializing.
Imports Newtonsoft.Json.Linq

Namespace SendinBlueResourcesTypes

#Region "Contacts"

	''' <summary>
	''' Marked Serializable so instances can pass through .NET serializers that require the
	''' attribute; every class in this namespace carries it.
	''' </summary>
	<Serializable()> _
	Public Class SBContact
        ''' <summary>
        ''' A JObject keeps attributes free-form, so any key/value set can be carried without a
        ''' typed class per attribute.
        ''' </summary>
        Public Property attributes As JObject
        Public Property listIds As List(Of Integer)
        Public Property unlinkListIds As List(Of Integer)
        ''' <summary>
        ''' Booleans are value types and default to False, so an unset flag cannot be told apart
        ''' from an explicit False.
        ''' </summary>
        Public Property updateEnabled As Boolean
        Public Property smtpBlacklistSender As List(Of String)
        Public Property email As String
        Public Property emailBlacklisted As Boolean
        Public Property smsBlacklisted As Boolean
    End Class

	<Serializable()> _
	Public Class SBContactIds
        Public Property ids As List(Of Integer)
    End Class

	<Serializable()> _
	Public Class SBContactEmails
        Public Property emails As List(Of String)
    End Class

#End Region

#Region "Emailing Campaigns"

	<Serializable()> _
	Public Class SBEmailCampaign
        Public Property tag As String
        Public Property sender As SBSender
        Public Property name As String
        Public Property htmlContent As String
        Public Property htmlUrl As String
        ''' <summary>
        ''' Nullable so that "no template" is Nothing rather than 0, which keeps it distinct from a
        ''' real id.
        ''' </summary>
        Public Property templateId As Nullable(Of Integer)
        ''' <summary>
        ''' Kept as a String, so no date parsing or format check happens here; the caller must
        ''' supply the exact text form.
        ''' </summary>
        Public Property scheduledAt As String
        Public Property subject As String
        Public Property replyTo As String
        Public Property toField As String
        Public Property recipients As SBRecipients
        Public Property attachmentUrl As String
        Public Property inlineImageActivation As Boolean
        Public Property mirrorActive As Boolean
        Public Property recurring As Boolean
        Public Property footer As String
        Public Property header As String
        Public Property utmCampaign As String
        Public Property params As JObject
        Public Property sendAtBestTime As Boolean
        Public Property abTesting As Boolean
        Public Property subjectA As String
        Public Property subjectB As String
        ''' <summary>
        ''' splitRule, winnerDelay, initialQuota and increaseRate default to 0 when unset; unlike
        ''' templateId, they cannot express absence.
        ''' </summary>
        Public Property splitRule As Integer
        Public Property winnerCriteria As String
        Public Property winnerDelay As Integer
        Public Property ipWarmupEnable As Boolean
        Public Property initialQuota As Integer
        Public Property increaseRate As Integer
    End Class

	<Serializable()> _
	Public Class SBSendReport
        Public Property language As String
        Public Property email As SBSendReportEmail
    End Class

	<Serializable()> _
	Public Class SBSendReportEmail
        ''' <summary>
        ''' Brackets escape the VB keyword To, letting the property be named to.
        ''' </summary>
        Public Property [to] As List(Of String)
        Public Property body As String
    End Class

	<Serializable()> _
	Public Class SBSender
        Public Property name As String
        Public Property email As String
        Public Property id As Integer
    End Class

	<Serializable()> _
	Public Class SBRecipients
        Public Property exclusionListIds As List(Of Integer)
        Public Property listIds As List(Of Integer)
    End Class

#End Region

#Region "Transactional Emails"

	<Serializable()> _
	Public Class SBTransactionalEmail
        Public Property sender As SBSender
        ''' <summary>
        ''' Recipient lists hold SBEmailInfo items, each pairing an address with an optional display
        ''' name.
        ''' </summary>
        Public Property [to] As List(Of SBEmailInfo)
        Public Property bcc As List(Of SBEmailInfo)
        Public Property cc As List(Of SBEmailInfo)
        Public Property replyTo As SBEmailInfo
        Public Property attachment As List(Of SBAttachmentInfo)
        Public Property headers As SBHeaders
        Public Property params As JObject
        ''' <summary>
        ''' Each SBMessageVersion repeats the recipient, params, reply-to and subject fields of the
        ''' enclosing message, letting one object carry several variants.
        ''' </summary>
        Public Property messageVersions As List(Of SBMessageVersion)
        Public Property tags As List(Of String)
        Public Property htmlContent As String
        Public Property textContent As String
        Public Property subject As String
        Public Property templateId As Nullable(Of Integer)
    End Class

	<Serializable()> _
	Public Class SBEmailInfo
        Public Property email As String
        Public Property name As String
    End Class

	<Serializable()> _
	Public Class SBAttachmentInfo
        Public Property url As String
        ''' <summary>
        ''' url and content are both optional strings; nothing in the class enforces that exactly
        ''' one of them is set.
        ''' </summary>
        Public Property content As String
        Public Property name As String
    End Class

	<Serializable()> _
	Public Class SBHeaders
        ''' <summary>
        ''' Underscored names are serialized as written unless a serializer renames them.
        ''' </summary>
        Public Property sender_ip As String
        Public Property X_Mailin_custom As String
        Public Property idempotencyKey As String
    End Class

	<Serializable()> _
	Public Class SBMessageVersion
        Public Property [to] As List(Of SBEmailInfo)
        Public Property params As JObject
        Public Property bcc As List(Of SBEmailInfo)
        Public Property cc As List(Of SBEmailInfo)
        Public Property replyTo As SBEmailInfo
        Public Property subject As String
    End Class

#End Region

#Region "Contact Attributes"

	<Serializable()> _
	Public Class SBContactAttribute
        ''' <summary>
        ''' value is a String here while SBContactAttributeEnumeration.value is an Integer, so the
        ''' two must not be mixed up when mapping.
        ''' </summary>
        Public Property value As String
        Public Property enumeration As List(Of SBContactAttributeEnumeration)
        Public Property type As String
    End Class

	<Serializable()> _
	Public Class SBContactAttributeEnumeration
        Public Property value As Integer
        Public Property label As String
    End Class

#End Region

End Namespace
