// Stand-in for the MailChimp.Net SDK: the models and requests that 004's ElvavelMailChimp uses, named in JSON
// as the MailChimp Marketing API v3 names them (see Manager.cs).
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using Newtonsoft.Json;
using Newtonsoft.Json.Converters;

namespace MailChimp.Net.Core
{
    /// <summary>A call the API refused: its detail and the fields it found wrong.</summary>
    public class MailChimpException : Exception
    {
        public MailChimpException(string detail, List<MailChimpError> errors) : base(detail)
        {
            Detail = detail;
            Errors = errors;
        }

        public string Detail { get; }
        public List<MailChimpError> Errors { get; }
    }

    public class MailChimpError
    {
        [JsonProperty("field")] public string Field { get; set; }
        [JsonProperty("message")] public string Message { get; set; }
    }

    public class CampaignTestRequest
    {
        [JsonProperty("test_emails")] public string[] Emails { get; set; }
        [JsonProperty("send_type")] public string EmailType { get; set; }
    }

    public class CampaignScheduleRequest
    {
        [JsonProperty("schedule_time")] public string ScheduleTime { get; set; }
    }

    public class TemplateRequest
    {
        public int Count { get; set; }
    }

    /// <summary>
    /// This request carries no paging or filter option in this stub, unlike the SDK's ListRequest,
    /// which does; here it only types the calls that take it.
    /// </summary>
    public class ListRequest
    {
    }
}

namespace MailChimp.Net.Models
{
    [JsonConverter(typeof(StringEnumConverter))]
    public enum CampaignType
    {
        [EnumMember(Value = "regular")] Regular,
        [EnumMember(Value = "plaintext")] Plaintext,
        [EnumMember(Value = "absplit")] Absplit,
        [EnumMember(Value = "rss")] Rss,
        [EnumMember(Value = "variate")] Variate
    }

    [JsonConverter(typeof(StringEnumConverter))]
    public enum Status
    {
        [EnumMember(Value = "subscribed")] Subscribed,
        [EnumMember(Value = "unsubscribed")] Unsubscribed,
        [EnumMember(Value = "cleaned")] Cleaned,
        [EnumMember(Value = "pending")] Pending,
        [EnumMember(Value = "transactional")] Transactional
    }

    [JsonConverter(typeof(StringEnumConverter))]
    public enum Visibility
    {
        [EnumMember(Value = "prv")] Prv,
        [EnumMember(Value = "pub")] Pub
    }

    [JsonConverter(typeof(StringEnumConverter))]
    public enum Match
    {
        [EnumMember(Value = "any")] Any,
        [EnumMember(Value = "all")] All
    }

    /// <summary>The segment condition on the subscriber's address (the only one the program builds, as 46).</summary>
    [JsonConverter(typeof(StringEnumConverter))]
    public enum ConditionType
    {
        [EnumMember(Value = "EmailAddress")] EmailAddress = 46
    }

    /// <summary>The "is" operator (the only one the program uses, as 14).</summary>
    [JsonConverter(typeof(StringEnumConverter))]
    public enum Operator
    {
        [EnumMember(Value = "is")] Is = 14
    }

    public class ApiInfo
    {
        [JsonProperty("account_name")] public string AccountName { get; set; }
    }

    public class Campaign
    {
        [JsonProperty("id")] public string Id { get; set; }
        [JsonProperty("web_id")] public int WebId { get; set; }
        [JsonProperty("type")] public CampaignType Type { get; set; }
        [JsonProperty("create_time")] public DateTime? CreateTime { get; set; }
        [JsonProperty("status")] public string Status { get; set; }
        [JsonProperty("emails_sent")] public int EmailsSent { get; set; }
        [JsonProperty("send_time")] public string SendTime { get; set; }
        [JsonProperty("content_type")] public string ContentType { get; set; }
        [JsonProperty("settings")] public Setting Settings { get; set; }
        [JsonProperty("recipients")] public Recipient Recipients { get; set; }

        public bool ShouldSerializeWebId() => false;
        public bool ShouldSerializeCreateTime() => false;
        public bool ShouldSerializeStatus() => false;
        public bool ShouldSerializeEmailsSent() => false;
        public bool ShouldSerializeSendTime() => false;
        public bool ShouldSerializeContentType() => false;
    }

    public class Setting
    {
        [JsonProperty("subject_line")] public string SubjectLine { get; set; }
        [JsonProperty("preview_text")] public string PreviewText { get; set; }
        [JsonProperty("title")] public string Title { get; set; }
        [JsonProperty("from_name")] public string FromName { get; set; }
        [JsonProperty("reply_to")] public string ReplyTo { get; set; }
        [JsonProperty("folder_id")] public string FolderId { get; set; }
        [JsonProperty("template_id")] public int TemplateId { get; set; }

        public bool ShouldSerializeTemplateId() => TemplateId != 0;
    }

    public class Recipient
    {
        [JsonProperty("list_id")] public string ListId { get; set; }
        [JsonProperty("segment_opts")] public SegmentOptions SegmentOptions { get; set; }
    }

    public class SegmentOptions
    {
        [JsonProperty("match")] public Match Match { get; set; }
        [JsonProperty("conditions")] public IEnumerable<Condition> Conditions { get; set; }
    }

    public class Condition
    {
        [JsonProperty("condition_type")] public ConditionType Type { get; set; }
        [JsonProperty("field")] public string Field { get; set; }
        [JsonProperty("op")] public Operator Operator { get; set; }
        [JsonProperty("value")] public object Value { get; set; }
    }

    public class ContentRequest
    {
        [JsonProperty("plain_text")] public string PlainText { get; set; }
        [JsonProperty("html")] public string Html { get; set; }
    }

    public class Content
    {
        [JsonProperty("plain_text")] public string PlainText { get; set; }
        [JsonProperty("html")] public string Html { get; set; }
    }

    public class Template
    {
        [JsonProperty("id")] public int Id { get; set; }
        [JsonProperty("type")] public string Type { get; set; }
        [JsonProperty("name")] public string Name { get; set; }
        [JsonProperty("drag_and_drop")] public bool DragAndDrop { get; set; }
        [JsonProperty("responsive")] public bool Responsive { get; set; }
        [JsonProperty("category")] public string Category { get; set; }
        [JsonProperty("date_created")] public DateTime? DateCreated { get; set; }
        [JsonProperty("created_by")] public string CreatedBy { get; set; }
        [JsonProperty("active")] public bool Active { get; set; }
        [JsonProperty("folder_id")] public string FolderId { get; set; }
        [JsonProperty("thumbnail")] public string Thumbnail { get; set; }
        [JsonProperty("share_url")] public string ShareUrl { get; set; }
    }

    public class List
    {
        [JsonProperty("id")] public string Id { get; set; }
        [JsonProperty("web_id")] public int WebId { get; set; }
        [JsonProperty("name")] public string Name { get; set; }
        [JsonProperty("contact")] public Contact Contact { get; set; }
        [JsonProperty("permission_reminder")] public string PermissionReminder { get; set; }
        [JsonProperty("campaign_defaults")] public CampaignDefaults CampaignDefaults { get; set; }
        [JsonProperty("email_type_option")] public bool EmailTypeOption { get; set; }
        [JsonProperty("visibility")] public Visibility? Visibility { get; set; }
        [JsonProperty("date_created")] public DateTime? DateCreated { get; set; }
        [JsonProperty("stats")] public Stats Stats { get; set; }

        public bool ShouldSerializeWebId() => false;
        public bool ShouldSerializeDateCreated() => false;
        public bool ShouldSerializeStats() => false;
    }

    public class Contact
    {
        [JsonProperty("company")] public string Company { get; set; }
        [JsonProperty("address1")] public string Address1 { get; set; }
        [JsonProperty("address2")] public string Address2 { get; set; }
        [JsonProperty("city")] public string City { get; set; }
        [JsonProperty("state")] public string State { get; set; }
        [JsonProperty("zip")] public string Zip { get; set; }
        [JsonProperty("country")] public string Country { get; set; }
        [JsonProperty("phone")] public string Phone { get; set; }
    }

    public class CampaignDefaults
    {
        [JsonProperty("from_name")] public string FromName { get; set; }
        [JsonProperty("from_email")] public string FromEmail { get; set; }
        [JsonProperty("subject")] public string Subject { get; set; }
        [JsonProperty("language")] public string Language { get; set; }
    }

    public class Stats
    {
        [JsonProperty("member_count")] public int MemberCount { get; set; }
        [JsonProperty("campaign_count")] public int CampaignCount { get; set; }
    }

    public class Member
    {
        [JsonProperty("email_address")] public string EmailAddress { get; set; }
        [JsonProperty("status_if_new")] public Status StatusIfNew { get; set; }
        [JsonProperty("status")] public Status Status { get; set; }
        [JsonProperty("language")] public string Language { get; set; }
        [JsonProperty("vip")] public bool IsVip { get; set; }
        [JsonProperty("list_id")] public string ListId { get; set; }
        [JsonProperty("merge_fields")] public Dictionary<string, object> MergeFields { get; set; } = new Dictionary<string, object>();

        public bool ShouldSerializeListId() => false;
    }

    public class SentTo
    {
        [JsonProperty("email_address")] public string EmailAddress { get; set; }
        [JsonProperty("status")] public string Status { get; set; }
        [JsonProperty("open_count")] public int OpenCount { get; set; }
        [JsonProperty("last_open")] public string LastOpen { get; set; }
        [JsonProperty("campaign_id")] public string CampaignId { get; set; }
    }

    public class Report
    {
        [JsonProperty("id")] public string Id { get; set; }
        [JsonProperty("emails_sent")] public int EmailsSent { get; set; }
        [JsonProperty("abuse_reports")] public int AbuseReports { get; set; }
        [JsonProperty("unsubscribed")] public int Unsubscribed { get; set; }
        [JsonProperty("opens")] public Opens Opens { get; set; } = new Opens();
        [JsonProperty("clicks")] public Clicks Clicks { get; set; } = new Clicks();
        [JsonProperty("facebook_likes")] public FacebookLikes FacebookLikes { get; set; } = new FacebookLikes();
    }

    public class Opens
    {
        [JsonProperty("opens_total")] public int OpensTotal { get; set; }
        [JsonProperty("unique_opens")] public int UniqueOpens { get; set; }
        [JsonProperty("open_rate")] public double OpenRate { get; set; }
        [JsonProperty("last_open")] public string LastOpen { get; set; }
    }

    public class Clicks
    {
        [JsonProperty("clicks_total")] public int ClicksTotal { get; set; }
        [JsonProperty("unique_clicks")] public int UniqueClicks { get; set; }
        [JsonProperty("click_rate")] public double ClickRate { get; set; }
        [JsonProperty("last_click")] public string LastClick { get; set; }
    }

    public class FacebookLikes
    {
        [JsonProperty("recipient_likes")] public int RecipientLikes { get; set; }
        [JsonProperty("unique_likes")] public int UniqueLikes { get; set; }
        [JsonProperty("facebook_likes")] public int FacebookLikeCount { get; set; }
    }

    /// <summary>A member's opens of a campaign.</summary>
    public class Open
    {
        [JsonProperty("email_address")] public string EmailAddress { get; set; }
        [JsonProperty("opens_count")] public int OpensCount { get; set; }
        [JsonProperty("opens")] public List<OpenTime> Opens { get; set; } = new List<OpenTime>();
    }

    public class OpenTime
    {
        [JsonProperty("timestamp")] public string Timestamp { get; set; }
    }

    public class UrlClicked
    {
        [JsonProperty("id")] public string Id { get; set; }
        [JsonProperty("url")] public string Url { get; set; }
    }

    public class ClickMember
    {
        [JsonProperty("email_address")] public string EmailAddress { get; set; }
        [JsonProperty("clicks")] public int Clicks { get; set; }
        [JsonProperty("url_id")] public string UrlId { get; set; }
    }
}
