// Stand-in for space-track.org (not reachable here), answering what ZendaDor's Database/SpaceTrack.vb
// sends: the form login (ajaxauth/login, a session cookie), and basicspacedata queries of the classes
// satcat, tle_latest and tle with the predicates it uses (NORAD_CAT_ID, EPOCH range, OBJECT_TYPE,
// CURRENT, ORDINAL, orderby, limit), as JSON or in the 3le/tle text formats. Its catalogue is built
// from the element sets of a TLE text file given at start; satcat fields that element sets do not
// carry (country, launch date, site, decay, RCS) are null, and every object counts as a payload.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;

namespace WebServer
{
    /// <summary>
    /// Accepts a form login that puts a new session id in memory and sets it as the cookie, then
    /// reads alternating path segments as predicates, builds records for the named class from the
    /// loaded element sets, and filters, orders and limits them before writing text lines or JSON.
    /// </summary>
    public sealed class SpaceTrackSite : ISite
    {
        private const string Cookie = "chocolatechip";
        private readonly List<ElementSet> sets = new List<ElementSet>();
        private readonly HashSet<string> sessions = new HashSet<string>();
        private readonly string user, password;

        public SpaceTrackSite(string tleText, string user, string password)
        {
            this.user = user;
            this.password = password;
            var lines = tleText.Split(new[] { '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries).Where(l => l.Trim() != "").ToList();
            for (int i = 0; i < lines.Count;)
            {
                if (lines[i].StartsWith("1 ") && i + 1 < lines.Count && lines[i + 1].StartsWith("2 "))
                { sets.Add(new ElementSet("", lines[i], lines[i + 1])); i += 2; }
                else if (i + 2 < lines.Count)
                { sets.Add(new ElementSet(lines[i], lines[i + 1], lines[i + 2])); i += 3; }
                else throw new InvalidDataException("Incomplete element set at: " + lines[i]);
            }
        }

        public bool Handle(HttpListenerContext context)
        {
            string path = context.Request.Url.AbsolutePath;
            if (path == "/ajaxauth/login" && context.Request.HttpMethod == "POST") { Login(context); return true; }
            // Logout leaves the id in sessions, so the cookie keeps working, unlike
            // space-track.org, which ends the session.
            if (path == "/ajaxauth/logout") { Server.Reply(context, 200, "application/json", "\"Successfully logged out\""); return true; }
            const string query = "/basicspacedata/query/";
            if (!path.StartsWith(query)) return false;

            var cookie = context.Request.Cookies[Cookie];
            if (cookie == null || !sessions.Contains(cookie.Value))
            {
                Server.Reply(context, 401, "application/json", "{\"error\":\"You must be logged in to complete this action\"}");
                return true;
            }
            string[] parts = path.Substring(query.Length).Split(new[] { '/' }, StringSplitOptions.RemoveEmptyEntries).Select(Uri.UnescapeDataString).ToArray();
            var predicates = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            for (int i = 0; i + 1 < parts.Length; i += 2) predicates[parts[i]] = parts[i + 1];
            string cls;
            if (!predicates.TryGetValue("class", out cls)) { Server.Reply(context, 400, "text/plain", "No class given."); return true; }

            List<Dictionary<string, string>> records;
            switch (cls.ToLowerInvariant())
            {
                case "satcat": records = SatCat(); break;
                case "tle_latest": records = TleRecords(true); break;
                case "tle": records = TleRecords(false); break;
                default: Server.Reply(context, 404, "text/plain", "Unknown class " + cls); return true;
            }
            records = Filter(records, predicates);

            string format;
            predicates.TryGetValue("format", out format);
            if (format == "3le" || format == "tle")
            {
                var sb = new StringBuilder();
                foreach (var r in records)
                {
                    if (format == "3le") sb.Append(r["TLE_LINE0"]).Append("\r\n");
                    sb.Append(r["TLE_LINE1"]).Append("\r\n").Append(r["TLE_LINE2"]).Append("\r\n");
                }
                Server.Reply(context, 200, "text/plain", sb.ToString());
            }
            else Server.Reply(context, 200, "application/json", ToJson(records));
            return true;
        }

        private void Login(HttpListenerContext context)
        {
            string body;
            using (var reader = new StreamReader(context.Request.InputStream, Encoding.UTF8)) body = reader.ReadToEnd();
            var form = body.Split('&').Select(p => p.Split(new[] { '=' }, 2)).Where(p => p.Length == 2)
                .ToDictionary(p => Uri.UnescapeDataString(p[0].Replace('+', ' ')), p => Uri.UnescapeDataString(p[1].Replace('+', ' ')));
            string identity, pass;
            if (form.TryGetValue("identity", out identity) && form.TryGetValue("password", out pass) && identity == user && pass == password)
            {
                string id = Guid.NewGuid().ToString("N");
                lock (sessions) sessions.Add(id);
                context.Response.AppendCookie(new System.Net.Cookie(Cookie, id, "/"));
                Server.Reply(context, 200, "application/json", "\"\"");
            }
            else Server.Reply(context, 200, "application/json", "{\"Login\":\"Failed\"}");
        }

        private List<Dictionary<string, string>> TleRecords(bool latest)
        {
            var list = new List<Dictionary<string, string>>();
            foreach (var group in sets.GroupBy(s => s.Norad))
            {
                int ordinal = 1;
                foreach (var s in group.OrderByDescending(s => s.Epoch))
                {
                    var r = s.ToTleRecord();
                    r["ORDINAL"] = (ordinal++).ToString();
                    list.Add(r);
                }
            }
            if (!latest) list.ForEach(r => r.Remove("ORDINAL"));
            return list;
        }

        private List<Dictionary<string, string>> SatCat()
        {
            return sets.GroupBy(s => s.Norad).Select(g => g.OrderByDescending(s => s.Epoch).First().ToSatCatRecord()).ToList();
        }

        private static List<Dictionary<string, string>> Filter(List<Dictionary<string, string>> records, Dictionary<string, string> predicates)
        {
            IEnumerable<Dictionary<string, string>> q = records;
            foreach (var p in predicates)
            {
                string key = p.Key.ToUpperInvariant(), value = p.Value;
                switch (key)
                {
                    // CURRENT and METADATA are accepted but ignored here, unlike space-track.org,
                    // where metadata/true wraps the rows in an object with a data array and
                    // CURRENT/Y keeps only current catalogue entries.
                    case "CLASS": case "FORMAT": case "METADATA": case "ORDERBY": case "LIMIT": case "CURRENT": break;
                    case "OBJECT_TYPE":
                        var types = value.Split(',');
                        q = q.Where(r => types.Contains("PAYLOAD", StringComparer.OrdinalIgnoreCase));
                        break;
                    case "EPOCH":
                        // Only the A--B range form is handled here, unlike space-track.org, which
                        // also takes operators such as > and < with relative dates like now-30.
                        var range = value.Split(new[] { "--" }, StringSplitOptions.None);
                        DateTime from = ParseDate(range[0]), to = range.Length > 1 ? ParseDate(range[1]) : from;
                        q = q.Where(r => { DateTime e = ElementSet.ParseEpoch(r["EPOCH"]); return e >= from && e <= to; });
                        break;
                    default:
                        // Only exact matches from a comma list are handled, unlike
                        // space-track.org, which also takes operators such as <>, ~~ and ^.
                        var values = value.Split(',');
                        q = q.Where(r => r.ContainsKey(key) && values.Any(v => Same(r[key], v)));
                        break;
                }
            }
            string orderby;
            if (predicates.TryGetValue("orderby", out orderby))
            {
                string[] o = orderby.Split(' ');
                string field = o[0].ToUpperInvariant();
                bool desc = o.Length > 1 && o[1].Equals("desc", StringComparison.OrdinalIgnoreCase);
                Func<Dictionary<string, string>, string> key = r => r.ContainsKey(field) ? r[field] ?? "" : "";
                var numeric = q.All(r => { double d; return double.TryParse(key(r), NumberStyles.Float, CultureInfo.InvariantCulture, out d); });
                if (numeric) q = desc ? q.OrderByDescending(r => double.Parse(key(r), CultureInfo.InvariantCulture)) : q.OrderBy(r => double.Parse(key(r), CultureInfo.InvariantCulture));
                else q = desc ? q.OrderByDescending(key, StringComparer.Ordinal) : q.OrderBy(key, StringComparer.Ordinal);
            }
            string limit;
            int n;
            if (predicates.TryGetValue("limit", out limit) && int.TryParse(limit, out n)) q = q.Take(n);
            return q.ToList();
        }

        private static bool Same(string a, string b)
        {
            double x, y;
            if (a == null) return false;
            if (double.TryParse(a, NumberStyles.Float, CultureInfo.InvariantCulture, out x) && double.TryParse(b, NumberStyles.Float, CultureInfo.InvariantCulture, out y)) return x == y;
            return string.Equals(a, b, StringComparison.OrdinalIgnoreCase);
        }

        private static DateTime ParseDate(string s)
        {
            return DateTime.Parse(s.Replace('T', ' '), CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal);
        }

        private static string ToJson(List<Dictionary<string, string>> records)
        {
            var sb = new StringBuilder("[");
            for (int i = 0; i < records.Count; i++)
            {
                if (i > 0) sb.Append(',');
                sb.Append('{');
                sb.Append(string.Join(",", records[i].Select(kv => "\"" + kv.Key + "\":" + (kv.Value == null ? "null" : "\"" + kv.Value.Replace("\\", "\\\\").Replace("\"", "\\\"") + "\""))));
                sb.Append('}');
            }
            return sb.Append(']').ToString();
        }
    }
}
