// Stand-in for the ITU's Space Network List pages that ZendaDor's SNL Part-B and Part-C updates read
// (Database/SNLPartB.vb, SNLPartC.vb); the site is not reachable here. It builds the pages from two data
// files of a folder given at start:
//   snl_partb.csv  the Part-B publications, one a line after a header line, comma separated, columns
//                  ntc_id,tgt_ntc_id,adm,ntwk_org,sat_name,stn_name,long_nom,d_rcv,ssn_ref,ssn_no,ssn_rev,
//                  ssn_rev_no,plan_part,removal,wic_no,d_wic,pdf (dates dd.mm.yyyy, pdf: a link or empty).
//                  Served: the latest IFIC (bsearchb/spublication.asp), an IFIC's publications as text
//                  (bresult/radvancedw_txt.asp?sel_ific=N, the data file's own lines) and as an HTML table
//                  of PageSize rows a page (bresult/radvance.asp?sel_ific=N&npage=k).
//   snl_partc.txt  the Part-C publications: "[n]" opens publication n, then "Label=value" lines (the
//                  details table), "file=doc type|file name|path|size" and "freq=emi/rcp|from|to" (MHz).
//                  Served: asreceived/Publication/DisplayPublication/n; an unknown n redirects to the
//                  publications' index page, as the site does.
// The CSV lists (bringing into use, suspension, Resolution 40) and the UCS data are served as files by FileSite.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;

namespace WebServer
{
    public sealed class ItuSite : ISite
    {
        private const string SnlRoot = "/net/ITU-R/space/snl/";
        private const string Publications = "/ITU-R/space/asreceived/Publication/";
        private const string SnsLink = "https://www.itu.int/online/sns/geo.sh?sat_type=G&ie=y&ntc_id=";
        private const int Ific = 14, NtcId = 0;

        private readonly string partBHeader;
        private readonly List<string[]> partB = new List<string[]>();
        private readonly Dictionary<int, List<KeyValuePair<string, string>>> partC = new Dictionary<int, List<KeyValuePair<string, string>>>();

        /// <summary>Rows of an IFIC shown on one page of radvance.asp.</summary>
        public int PageSize { get; set; } = 50;

        public ItuSite(string folder)
        {
            string fileB = Path.Combine(folder, "snl_partb.csv");
            if (File.Exists(fileB))
            {
                var lines = File.ReadAllLines(fileB).Where(l => l.Trim() != "").ToList();
                partBHeader = lines.FirstOrDefault();
                foreach (string line in lines.Skip(1))
                {
                    string[] cells = line.Split(',');
                    if (cells.Length != 17) throw new InvalidDataException("snl_partb.csv: 17 columns expected in: " + line);
                    partB.Add(cells);
                }
            }
            string fileC = Path.Combine(folder, "snl_partc.txt");
            if (File.Exists(fileC))
            {
                List<KeyValuePair<string, string>> current = null;
                foreach (string line in File.ReadAllLines(fileC).Select(l => l.Trim()).Where(l => l != ""))
                {
                    if (line.StartsWith("[") && line.EndsWith("]"))
                        partC[int.Parse(line.Substring(1, line.Length - 2))] = current = new List<KeyValuePair<string, string>>();
                    else if (current != null && line.Contains("="))
                        current.Add(new KeyValuePair<string, string>(line.Substring(0, line.IndexOf('=')).Trim(), line.Substring(line.IndexOf('=') + 1).Trim()));
                    else throw new InvalidDataException("snl_partc.txt: unexpected line: " + line);
                }
            }
        }

        public bool Handle(HttpListenerContext context)
        {
            string path = context.Request.Url.AbsolutePath;
            var query = context.Request.QueryString;
            if (partBHeader != null && path == SnlRoot + "bsearchb/spublication.asp")
            {
                int latest = partB.Count == 0 ? 0 : partB.Max(r => int.Parse(r[Ific]));
                Server.Reply(context, 200, "text/html", "<html><body><h2>Space Network List - Part B</h2><p>Last update: IFIC " + latest + "</p></body></html>");
                return true;
            }
            if (partBHeader != null && path == SnlRoot + "bresult/radvancedw_txt.asp")
            {
                var lines = new List<string> { partBHeader };
                lines.AddRange(OfIfic(query["sel_ific"]).Select(r => string.Join(",", r)));
                Server.Reply(context, 200, "text/plain", string.Join("\r\n", lines) + "\r\n");
                return true;
            }
            if (partBHeader != null && path == SnlRoot + "bresult/radvance.asp")
            {
                int page;
                // An unreadable or non-positive npage shows the first page, and a page past the
                // last row gives a table with headings only.
                if (!int.TryParse(query["npage"] ?? "1", out page) || page < 1) page = 1;
                Server.Reply(context, 200, "text/html", PartBPage(query["sel_ific"], OfIfic(query["sel_ific"]).Skip((page - 1) * PageSize).Take(PageSize)));
                return true;
            }
            if (partC.Count > 0 && path.StartsWith(Publications))
            {
                int id;
                List<KeyValuePair<string, string>> publication;
                string rest = path.Substring(Publications.Length);
                if (rest.StartsWith("DisplayPublication/") && int.TryParse(rest.Substring("DisplayPublication/".Length), out id) && partC.TryGetValue(id, out publication))
                    Server.Reply(context, 200, "text/html", PartCPage(id, publication));
                else if (rest == "")
                    Server.Reply(context, 200, "text/html", "<html><body><h2>Publications as received</h2></body></html>");
                else
                {
                    context.Response.Redirect(new Uri(context.Request.Url, Publications).AbsoluteUri);
                    context.Response.Close();
                }
                return true;
            }
            return false;
        }

        private IEnumerable<string[]> OfIfic(string ific)
        {
            return partB.Where(r => r[Ific] == (ific ?? "").Trim());
        }

        private static string PartBPage(string ific, IEnumerable<string[]> rows)
        {
            var html = new StringBuilder("<html><body>\r\n<h2>Space Network List - Part B</h2>\r\n<table border='1' cellpadding='2'>\r\n");
            html.Append("<tr><td colspan='15'>IFIC ").Append(WebUtility.HtmlEncode(ific)).Append("</td></tr>\r\n<tr>");
            foreach (string title in new[] { "Notice ID", "Adm", "Ntwk org", "Satellite name", "Station name", "Long. nom.", "Date of receipt", "Special section", "No.", "Rev.", "Rev. no.", "Removal", "Plan part", "IFIC", "IFIC date" })
                html.Append("<td>").Append(title).Append("</td>");
            html.Append("</tr>\r\n");
            foreach (string[] r in rows)
            {
                string[] cells =
                {
                    "<a href='" + SnsLink + r[NtcId] + "'>" + r[NtcId] + "</a>", r[2], r[3],
                    r[16] == "" ? r[4] : "<a href='" + r[16] + "'>" + r[4] + "</a>",
                    r[5], r[6], r[7], r[8], r[9], r[10], r[11], r[13], r[12],
                    "<a href='radvance.asp?sel_ific=" + r[Ific] + "'>" + r[Ific] + "</a>", r[15]
                };
                html.Append("<tr><td>").Append(string.Join("</td><td>", cells)).Append("</td></tr>\r\n");
            }
            return html.Append("</table>\r\n</body></html>").ToString();
        }

        private static string PartCPage(int id, List<KeyValuePair<string, string>> publication)
        {
            var html = new StringBuilder("<html><body>\r\n<h2>Publication ").Append(id).Append("</h2>\r\n<table class='details'>\r\n");
            foreach (var kv in publication.Where(kv => kv.Key != "file" && kv.Key != "freq"))
                html.Append("<tr><td>").Append(kv.Key).Append("</td><td>").Append(WebUtility.HtmlEncode(kv.Value)).Append("</td></tr>\r\n");
            html.Append("</table>\r\n<table class='files'>\r\n<thead><tr><th>Doc type</th><th>Document</th><th>Size</th></tr></thead>\r\n<tbody>\r\n");
            foreach (var kv in publication.Where(kv => kv.Key == "file"))
            {
                string[] f = kv.Value.Split('|');
                html.Append("<tr><td>").Append(f[0]).Append("</td><td><a href=\"").Append(f[2]).Append("\">").Append(f[1]).Append("</a></td><td>").Append(f[3]).Append("</td></tr>\r\n");
            }
            html.Append("</tbody>\r\n</table>\r\n<table class='notes'><tr><td>Documents are published as received.</td></tr></table>\r\n");
            html.Append("<table class='freq'>\r\n<thead><tr><th>Emi/Rcp</th><th>Freq from (MHz)</th><th>Freq to (MHz)</th></tr></thead>\r\n<tbody>\r\n");
            foreach (var kv in publication.Where(kv => kv.Key == "freq"))
                html.Append("<tr><td>").Append(string.Join("</td><td>", kv.Value.Split('|'))).Append("</td></tr>\r\n");
            return html.Append("</tbody>\r\n</table>\r\n</body></html>").ToString();
        }
    }
}
