// Stand-in for the MailChimp.Net SDK (no registry serves it): MailChimpManager and the calls that 004's
// ElvavelMailChimp makes, sent over HTTP to the MailChimp Marketing API v3. As the real API has it, the base URL
// is https://<dc>.api.mailchimp.com/3.0/ with <dc> the datacenter after the key's '-', and the key goes as the
// password of Basic authentication. The program's setting MailChimpApiUrl (a format with {0} for the datacenter)
// points it elsewhere: here the local stand-in of stubs/services.py. A refused call throws MailChimpException.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Reflection;
using System.Text;
using System.Threading.Tasks;
using MailChimp.Net.Core;
using MailChimp.Net.Models;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace MailChimp.Net
{
    public class MailChimpManager
    {
        public MailChimpManager(string apiKey)
        {
            var api = new Api(apiKey);
            Api = new ApiLogic(api);
            Campaigns = new CampaignLogic(api);
            Content = new ContentLogic(api);
            Reports = new ReportLogic(api);
            Templates = new TemplateLogic(api);
            Lists = new ListLogic(api);
            Members = new MemberLogic(api);
        }

        public ApiLogic Api { get; }
        public CampaignLogic Campaigns { get; }
        public ContentLogic Content { get; }
        public ReportLogic Reports { get; }
        public TemplateLogic Templates { get; }
        public ListLogic Lists { get; }
        public MemberLogic Members { get; }
    }

    /// <summary>One request to the API: JSON in and out, snake_case names as the API writes them.</summary>
    internal class Api
    {
        private static readonly HttpClient Http = new HttpClient();
        private readonly string _key;
        private readonly string _baseUrl;

        public Api(string apiKey)
        {
            _key = apiKey ?? "";
            int dash = _key.LastIndexOf('-');
            if (dash < 0) throw new ArgumentException("The API key has no datacenter (the part after '-').");
            _baseUrl = string.Format(Setting("MailChimpApiUrl") ?? "https://{0}.api.mailchimp.com/3.0/", _key.Substring(dash + 1));
        }

        /// <summary>The program's setting of that name (OBRIVIA.Config.AppSettings), if the program has one.</summary>
        private static string Setting(string key)
        {
            Type config = AppDomain.CurrentDomain.GetAssemblies().Select(a => a.GetType("OBRIVIA.Config", false)).FirstOrDefault(t => t != null);
            dynamic settings = config?.GetProperty("AppSettings", BindingFlags.Public | BindingFlags.Static)?.GetValue(null);
            return settings == null ? null : (string)settings[key]?.Value;
        }

        public async Task<JToken> SendAsync(HttpMethod method, string path, object body = null)
        {
            var request = new HttpRequestMessage(method, _baseUrl.TrimEnd('/') + "/" + path);
            request.Headers.Authorization = new AuthenticationHeaderValue("Basic", Convert.ToBase64String(Encoding.UTF8.GetBytes("anystring:" + _key)));
            if (body != null)
                request.Content = new StringContent(JsonConvert.SerializeObject(body, new JsonSerializerSettings { NullValueHandling = NullValueHandling.Ignore }),
                                                    Encoding.UTF8, "application/json");
            using (HttpResponseMessage response = await Http.SendAsync(request).ConfigureAwait(false))
            {
                string text = await response.Content.ReadAsStringAsync().ConfigureAwait(false);
                if (!response.IsSuccessStatusCode)
                {
                    JObject problem = text.TrimStart().StartsWith("{") ? JObject.Parse(text) : new JObject();
                    throw new MailChimpException((string)problem["detail"] ?? response.ReasonPhrase,
                                                 problem["errors"]?.ToObject<List<MailChimpError>>() ?? new List<MailChimpError>());
                }
                return string.IsNullOrEmpty(text) ? null : JToken.Parse(text);
            }
        }

        public async Task<T> GetAsync<T>(HttpMethod method, string path, object body = null, string member = null)
        {
            JToken json = await SendAsync(method, path, body).ConfigureAwait(false);
            if (member != null) json = json?[member];
            return json == null ? default(T) : json.ToObject<T>();
        }

        public static string Id(string id) => Uri.EscapeDataString(id ?? "");
    }

    public class ApiLogic
    {
        private readonly Api _api;
        internal ApiLogic(Api api) { _api = api; }

        public Task<ApiInfo> GetInfoAsync() => _api.GetAsync<ApiInfo>(HttpMethod.Get, "");
    }

    public class CampaignLogic
    {
        private static readonly HttpMethod Patch = new HttpMethod("PATCH");
        private readonly Api _api;
        internal CampaignLogic(Api api) { _api = api; }

        public Task<Campaign> GetAsync(string campaignId) => _api.GetAsync<Campaign>(HttpMethod.Get, "campaigns/" + Api.Id(campaignId));

        public Task<IEnumerable<Campaign>> GetAllAsync() => _api.GetAsync<IEnumerable<Campaign>>(HttpMethod.Get, "campaigns?count=1000", null, "campaigns");

        /// <summary>Creates the campaign, or changes the one of its id.</summary>
        public Task<Campaign> AddOrUpdateAsync(Campaign campaign) =>
            string.IsNullOrEmpty(campaign.Id) ? _api.GetAsync<Campaign>(HttpMethod.Post, "campaigns", campaign)
                                              : _api.GetAsync<Campaign>(Patch, "campaigns/" + Api.Id(campaign.Id), campaign);

        public Task SendAsync(string campaignId) => Action(campaignId, "send", null);

        public Task CancelAsync(string campaignId) => Action(campaignId, "cancel-send", null);

        public Task<Campaign> ReplicateCampaignAsync(string campaignId) =>
            _api.GetAsync<Campaign>(HttpMethod.Post, "campaigns/" + Api.Id(campaignId) + "/actions/replicate");

        /// <summary>Without a request the campaign is scheduled for the next quarter hour (UTC), the API's first free slot.</summary>
        public Task ScheduleAsync(string campaignId, CampaignScheduleRequest request) =>
            Action(campaignId, "schedule", request ?? new CampaignScheduleRequest { ScheduleTime = NextQuarterHour() });

        public Task UnscheduleAsync(string campaignId, CampaignScheduleRequest request) => Action(campaignId, "unschedule", request);

        public Task TestAsync(string campaignId, CampaignTestRequest request) => Action(campaignId, "test", request);

        public Task DeleteAsync(string campaignId) => _api.SendAsync(HttpMethod.Delete, "campaigns/" + Api.Id(campaignId));

        private Task Action(string campaignId, string action, object body) =>
            _api.SendAsync(HttpMethod.Post, "campaigns/" + Api.Id(campaignId) + "/actions/" + action, body);

        private static string NextQuarterHour()
        {
            DateTime now = DateTime.UtcNow;
            DateTime slot = new DateTime(now.Year, now.Month, now.Day, now.Hour, now.Minute / 15 * 15, 0, DateTimeKind.Utc).AddMinutes(15);
            return slot.ToString("yyyy-MM-ddTHH:mm:ss+00:00");
        }
    }

    public class ContentLogic
    {
        private readonly Api _api;
        internal ContentLogic(Api api) { _api = api; }

        public Task<Content> AddOrUpdateAsync(string campaignId, ContentRequest content) =>
            _api.GetAsync<Content>(HttpMethod.Put, "campaigns/" + Api.Id(campaignId) + "/content", content);
    }

    public class ReportLogic
    {
        private readonly Api _api;
        internal ReportLogic(Api api) { _api = api; }

        public Task<IEnumerable<Report>> GetAllReportsAsync() => _api.GetAsync<IEnumerable<Report>>(HttpMethod.Get, "reports?count=1000", null, "reports");

        public Task<Report> GetReportAsync(string campaignId) => _api.GetAsync<Report>(HttpMethod.Get, "reports/" + Api.Id(campaignId));

        public Task<IEnumerable<SentTo>> GetSentToRecipientsAsync(string campaignId) =>
            _api.GetAsync<IEnumerable<SentTo>>(HttpMethod.Get, "reports/" + Api.Id(campaignId) + "/sent-to?count=1000", null, "sent_to");

        public Task<IEnumerable<Open>> GetCampaignOpenReportAsync(string campaignId) =>
            _api.GetAsync<IEnumerable<Open>>(HttpMethod.Get, "reports/" + Api.Id(campaignId) + "/open-details?count=1000", null, "members");

        public Task<IEnumerable<UrlClicked>> GetClickReportAsync(string campaignId) =>
            _api.GetAsync<IEnumerable<UrlClicked>>(HttpMethod.Get, "reports/" + Api.Id(campaignId) + "/click-details?count=1000", null, "urls_clicked");

        public Task<IEnumerable<ClickMember>> GetClickReportMembersAsync(string campaignId, string linkId) =>
            _api.GetAsync<IEnumerable<ClickMember>>(HttpMethod.Get, "reports/" + Api.Id(campaignId) + "/click-details/" + Api.Id(linkId) + "/members?count=1000", null, "members");
    }

    public class TemplateLogic
    {
        private static readonly HttpMethod Patch = new HttpMethod("PATCH");
        private readonly Api _api;
        internal TemplateLogic(Api api) { _api = api; }

        /// <summary>
        /// Only the request's Count is used in this stub (ten when the request is null), so its
        /// other fields never reach the API; the real SDK builds the query string from the whole
        /// request.
        /// </summary>
        public Task<IEnumerable<Template>> GetAllAsync(TemplateRequest request) =>
            _api.GetAsync<IEnumerable<Template>>(HttpMethod.Get, "templates?count=" + (request?.Count ?? 10), null, "templates");

        public Task<Template> CreateAsync(string name, string folderId, string html) =>
            _api.GetAsync<Template>(HttpMethod.Post, "templates", new { name, folder_id = string.IsNullOrEmpty(folderId) ? null : folderId, html });

        public Task<Template> UpdateAsync(int templateId, string name, string folderId, string html) =>
            _api.GetAsync<Template>(Patch, "templates/" + templateId, new { name, folder_id = string.IsNullOrEmpty(folderId) ? null : folderId, html });

        public Task DeleteAsync(int templateId) => _api.SendAsync(HttpMethod.Delete, "templates/" + templateId);
    }

    public class ListLogic
    {
        private static readonly HttpMethod Patch = new HttpMethod("PATCH");
        private readonly Api _api;
        internal ListLogic(Api api) { _api = api; }

        /// <summary>
        /// The request argument is ignored in this stub, so no count, offset or filter reaches the
        /// API, which then answers with its default page of ten lists; the real SDK builds the
        /// query string of this call from the request.
        /// </summary>
        public Task<IEnumerable<List>> GetAllAsync(ListRequest request) => _api.GetAsync<IEnumerable<List>>(HttpMethod.Get, "lists", null, "lists");

        public Task<List> AddOrUpdateAsync(List list) =>
            string.IsNullOrEmpty(list.Id) ? _api.GetAsync<List>(HttpMethod.Post, "lists", list)
                                          : _api.GetAsync<List>(Patch, "lists/" + Api.Id(list.Id), list);

        public Task DeleteAsync(string listId) => _api.SendAsync(HttpMethod.Delete, "lists/" + Api.Id(listId));
    }

    public class MemberLogic
    {
        private readonly Api _api;
        internal MemberLogic(Api api) { _api = api; }

        public Task<IEnumerable<Member>> GetAllAsync(string listId) =>
            _api.GetAsync<IEnumerable<Member>>(HttpMethod.Get, "lists/" + Api.Id(listId) + "/members?count=1000", null, "members");

        /// <summary>Adds the member, or changes the one of that address (PUT on the address's hash, as the API has it).</summary>
        public Task<Member> AddOrUpdateAsync(string listId, Member member) =>
            _api.GetAsync<Member>(HttpMethod.Put, "lists/" + Api.Id(listId) + "/members/" + Hash(member.EmailAddress), member);

        public Task DeleteAsync(string listId, string emailAddress) =>
            _api.SendAsync(HttpMethod.Delete, "lists/" + Api.Id(listId) + "/members/" + Hash(emailAddress));

        /// <summary>The member's id: the MD5 of the lower-case address.</summary>
        private static string Hash(string emailAddress)
        {
            using (var md5 = System.Security.Cryptography.MD5.Create())
                return string.Concat(md5.ComputeHash(Encoding.UTF8.GetBytes((emailAddress ?? "").ToLowerInvariant())).Select(b => b.ToString("x2")));
        }
    }
}
