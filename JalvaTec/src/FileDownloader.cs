/*
 * Crawls web pages into a DataGridView level by level and downloads single files. Every member is
 * static, so all callers share the progress controls, the stop flag and the proxy settings.
 * GetLinks drives the crawl: each pass fetches page rows through GetFileSource, hands the HTML to
 * AddLinks, which takes hrefs from FindLinks, resolves and filters them and appends rows, and then
 * removes each expanded page row. Setting isStop makes the fetch, the link scan and the level loop
 * return early. DownloadWebFile runs apart from the crawl and reports through the shared label and
 * progress bar when they are set.
 */
namespace JalvaTec
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Net;
    using System.ComponentModel;
    using System.Windows.Forms;
    using System.Text.RegularExpressions;

    public class FileDownloader
    {
        public static ProgressBar progressBar = null;
        public static Label      lblMessage = null;
        public static string     TempFile = null;
        /// <summary>
        /// GetFileSource, AddLinks and GetLinks check this flag, and nothing in this class sets it
        /// back to false, so once it is true every later crawl returns at once.
        /// </summary>
        public static bool       isStop = false;

        #region Proxy
        /// <summary>
        /// When true, both web methods route through a WebProxy built from ProxyServer and
        /// ProxyPort; ProxyPort must parse as an integer, or int.Parse throws and the callers'
        /// catch blocks turn that into "" or false.
        /// </summary>
        public static bool UsingFromProxy;
        public static string ProxyServer;
        public static string ProxyPort;
        #endregion

        #region FileSource
        /// <summary>
        /// Verilen url teki dosyayı dönterir.
        /// </summary>
        public static string GetFileSource(string url)
        {
            try
            {
                // A stopped crawl gets an empty string, which FindLinks turns into no links.
                if (isStop) return ""; 
                WebClient wc = new WebClient();
                if (UsingFromProxy)
                    wc.Proxy = new WebProxy(ProxyServer, int.Parse(ProxyPort));

                return wc.DownloadString(new Uri(url));
            }
            catch
            {
                // Network, URI and proxy failures also give "", so a failed page looks the same as
                // an empty one.
                return "";
            }
        }

        /// <summary>
        /// Upadate Dosyalarındakileri indiriyoruz.
        /// </summary>
        public static bool DownloadWebFile(string url, string tarPath)
        {
            try
            {
                WebClient client = new WebClient();
                if (UsingFromProxy)
                    client.Proxy = new WebProxy(ProxyServer, int.Parse(ProxyPort));

                client.DownloadFileCompleted += new AsyncCompletedEventHandler(Completed);
                client.DownloadProgressChanged += new DownloadProgressChangedEventHandler(ProgressChanged);
                // DownloadFileAsync returns once the transfer starts, so true only means it began;
                // the outcome arrives later in Completed.
                client.DownloadFileAsync(new Uri(url), tarPath);

                client.Dispose();

                return true;
            }
            catch
            {
                return false;
            }

        }

        private static void Completed(object sender, AsyncCompletedEventArgs e)
        {
            if (lblMessage != null)
                lblMessage.Text = e.Error == null ? "İndirme Tamamlandı!" : "İndirme Hatası: " + e.Error.Message;
        }
        private static void ProgressChanged(object sender, DownloadProgressChangedEventArgs e)
        {
            if (progressBar != null)
            {
                // ProgressPercentage runs from 0 to 100, which matches a ProgressBar left at its
                // default range.
                progressBar.Value = e.ProgressPercentage;
                if (lblMessage != null)
                    lblMessage.Text = "% " + e.ProgressPercentage.ToString() + " tamamlandı";
            }
        }

        #endregion

        public static List<string> FindLinks(string FileText)
        {
            // DoEvents lets the form process pending UI messages during a long crawl, including
            // any handler that sets isStop.
            Application.DoEvents();

            List<string> AList = new List<string>();
            // Each match runs from "<a" to the nearest "</a>", across line breaks; group 1 is the
            // whole anchor element.
            MatchCollection TheMatches = Regex.Matches(FileText,
                  @"(<a.*?>*?</a>)", RegexOptions.IgnoreCase | RegexOptions.Singleline);

            foreach (Match TheMatch in TheMatches)
            {
                string Val = TheMatch.Groups[1].Value;
                LinkItem Item = new LinkItem();
                // Only double-quoted href values are captured; an anchor without one leaves Href
                // null, and that null still goes into the list, where AddLinks skips it.
                Match TheMatchHref = Regex.Match(Val, "href=\"(.*?)\"",
                      RegexOptions.IgnoreCase | RegexOptions.Singleline);
                if (TheMatchHref.Success)
                    Item.Href = TheMatchHref.Groups[1].Value;

                string strRegex = @"\s*<.*?>\s*";
                string Remove = Regex.Replace(Val, strRegex, "", RegexOptions.Singleline);
                Item.Text = Remove;

                // Only the hrefs are returned, in document order and with duplicates.
                AList.Add(Item.Href);
            }
            return AList;
        }

        public static bool              AddLinks(
            DataGridView    dg,
            string          url,
            int             level,
            string          file,
            string[]        elseStr, 
            string[]        withStr, 
            bool            lastLevel, 
            ArrayList       PreLinks,
            bool            justCurrentSite)
        {
            try
            {
                if (isStop) return false;

                bool add_pages = false;
                List<string> MyLinks = FindLinks(file);
                Uri myUri = new Uri(url);
                // PreLinks is the one list GetLinks passes to every call, so it gathers each
                // fetched page and each added link across the whole crawl.
                PreLinks.Add(myUri.AbsoluteUri);

                for (int x = 0; x < MyLinks.Count; x++)
                {
                    Application.DoEvents();
                    if (isStop) return false;
                    if (MyLinks[x] == null) continue;
                    // Relative hrefs resolve against the page URL; a malformed href throws, which
                    // ends this page's scan in the catch below.
                    Uri newUri = new Uri(myUri, MyLinks[x]);
                    bool add_link = false;

                    if (newUri.AbsoluteUri.Length > url.Length && newUri.Host == myUri.Host)
                        add_link = true;

                    #region Bakılacak geçerli site
                    if (!justCurrentSite)
                    {
                        // With justCurrentSite false, links to other hosts also qualify, but only
                        // the first time they appear in PreLinks.
                        if (newUri.Host != myUri.Host && !PreLinks.Contains(newUri.AbsoluteUri))
                            add_link = true;
                    }
                    #endregion


                    if (add_link)
                    {
                        PreLinks.Add(newUri.AbsoluteUri);
                        bool add_row = true;
                        string Ftype = "p";
                        // A link whose last path segment contains a dot is treated as a file and
                        // gets type "f"; all other links stay "p".
                        string[] dirs = MyLinks[x].Split('/');
                        // For example, "files/report.pdf" ends in "report.pdf" and becomes "f",
                        // while "files/" ends in an empty segment and stays "p".
                        if (dirs.Length > 0)
                        {
                            if (dirs[dirs.Length - 1] != null)
                            {
                                if (dirs[dirs.Length - 1].Contains("."))
                                {
                                    Ftype = "f";
                                }

                            }

                        }
                        // Filters apply to files and on the last level; otherwise every qualifying
                        // link is kept.
                        if (Ftype == "f" || lastLevel)
                        {
                            for (int i = 0; i < elseStr.Length; i++)
                            {
                                // Empty exclusion entries are ignored; the first entry found in
                                // the link drops it.
                                if (MyLinks[x].Contains(elseStr[i]) && elseStr[i] != "")
                                {
                                    add_row = false;
                                    break;
                                }
                            }

                            // A non-empty withStr acts as a whitelist: the link stays only if it
                            // contains one of the entries, and an empty entry matches every link.
                            if (add_row && withStr.Length > 0)
                            {
                                add_row = false;
                                for (int i = 0; i < withStr.Length; i++)
                                {
                                    if (MyLinks[x].Contains(withStr[i]))
                                    {
                                        add_row = true;
                                        break;
                                    }
                                }
                            }
                        }
                        if (add_row)
                        {
                            Application.DoEvents();
                            dg.Rows.Add();
                            int row = dg.Rows.Count - 1;
                            // Column 0 holds the link's position in its page, 4 the crawl level, 5
                            // the type and "Link" the absolute URL; GetLinks reads the URL back
                            // from column 1, so "Link" must be that column.
                            dg.Rows[row].Cells[5].Value = Ftype;
                            if (Ftype == "p") add_pages = true;
                            dg.Rows[row].Cells[0].Value = x + 1;
                            dg.Rows[row].Cells["Link"].Value = newUri.AbsoluteUri;
                            dg.Rows[row].Cells[4].Value = level;
                        }
                    }
                }
                // True only when at least one page row was added, which tells the first pass of
                // GetLinks that there is something to expand.
                return add_pages;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
                return true;// else fonksüyonuna geçsin diye true dönüyoruz
            }
        }

        public static void              GetLinks(
            DataGridView                        dg,
            string                              url,
            string                              fileTypes,
            string[]                            elseStr,
            string[]                            withStr,
            int                                 level,
            bool                                justCurrentSite,
            long                                Maxcnt
            )
        {
            if (isStop) return; 
            Application.DoEvents();
            // PreLinks is sized from Maxcnt, with 1000 when it is 0: Maxcnt 200 gives capacity 201
            // and Maxcnt 0 gives 1001.
            ArrayList preLinks = new ArrayList((int)(Maxcnt == 0 ? 1000 : Maxcnt) + 1);
            bool add_pages = true;
            for (int i = 0; i < level; i++)
            {
                if (isStop) return; 
                add_pages = false;
                // Rows that AddLinks appends land after eskicount, so they wait for the next pass.
                int eskicount = dg.Rows.Count;
                // Only the first pass on an empty grid starts from url; a grid that already has
                // rows is expanded from those rows, even on the first pass.
                if (i == 0 && dg.Rows.Count == 0)
                {
                    Application.DoEvents();
                    add_pages = AddLinks(dg, url, i + 1, GetFileSource(url), elseStr, withStr, i == level - 1, preLinks, justCurrentSite);
                }
                else
                {
                    int k;
                    // k advances only past non-page rows, since removing row k shifts the next row
                    // into place.
                    for (k = 0; k < eskicount; )
                    {
                        if (dg.Rows[k].Cells[5].Value != null)
                        {
                            if (dg.Rows[k].Cells[5].Value.ToString() == "p")
                            {

                                add_pages = true;
                                Application.DoEvents();
                                // The return value is ignored here; add_pages is true for this
                                // pass once any page row is expanded.
                                AddLinks(dg,
                                    dg.Rows[k].Cells[1].Value.ToString(),
                                    i + 1,
                                    GetFileSource(dg.Rows[k].Cells[1].Value.ToString()),
                                    elseStr,
                                    withStr,
                                    i == level - 1,
                                    preLinks,
                                    justCurrentSite);
                                // Each expanded page row is removed, so after a pass only file
                                // rows and rows added during that pass remain.
                                dg.Rows.RemoveAt(k);
                                eskicount--;
                            }
                            else
                                k++;
                        }
                        else
                            k++;

                    }
                    // k ends equal to the number of rows left from this pass, all of them non-page
                    // rows: with Maxcnt 50 and 60 such rows, the crawl stops.
                    if (Maxcnt > 0 && k >= Maxcnt)
                    {
                        add_pages = false;
                        break;
                    }
                }

                // A pass that expanded no pages ends the crawl before the set level is reached.
                if (!add_pages) break;
            }
        }
    }

    public struct LinkItem
    {
        public string Href;
        public string Text;

        public override string ToString()
        {
            // Href and Text are joined with a newline and a tab.
            return Href + "\n\t" + Text;
        }
    }
}
