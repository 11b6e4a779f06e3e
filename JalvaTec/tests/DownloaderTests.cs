/*
 * Tests the DownloadFileAssets catalogue, the static FileDownloader members and
 * FileDownloaderWithEvent against the UpdateServer fixture on loopback. FileDownloader's settings
 * and controls are static and shared, so each test that changes them sets them back. Crawl builds
 * a DataGridView with the column layout GetLinks fills, optionally seeds rows, and returns the
 * Link column in row order.
 */
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Threading.Tasks;
using System.Windows.Forms;
using Selnonor.Lanravex.Security;
using Xunit;

namespace JalvaTec.Tests
{
    public class DownloaderTests : IClassFixture<UpdateServer>
    {
        private readonly UpdateServer server;
        private readonly string site;

        public DownloaderTests(UpdateServer server)
        {
            this.server = server;
            site = "http://127.0.0.1:" + server.Port;
            // A WebProxy with no address sends requests straight to the loopback server.
            WebRequest.DefaultWebProxy = new WebProxy();
        }

        [Fact]
        public void TheCatalogueGivesEachProgramsFileAndFolder()
        {
            DownloadFile alpmx = DownloadFileAssets.GetDownloadFileInfo(ProgramType.ALPMX);
            Assert.Equal("Alpemix.exe", alpmx.program_file);
            Assert.Equal("http://updates.example/prg/diger/Alpemix.exe", alpmx.download_from);
            Assert.Equal("Alpemix Uzak Destek Programı", alpmx.program_name);
            Assert.Equal(SharedFunctions.AssemblyDirectory, DownloadFileAssets.GetTargetDirInfo(alpmx));
            // HAVUZ files go to a Kaynak subfolder and SENASYS files to Admin, while ALPMX uses
            // the assembly folder itself.
            Assert.Equal(SharedFunctions.AssemblyDirectory + @"\Kaynak", DownloadFileAssets.GetTargetDirInfo(DownloadFileAssets.GetDownloadFileInfo(ProgramType.HAVUZ)));
            Assert.Equal(SharedFunctions.AssemblyDirectory + @"\Admin", DownloadFileAssets.GetTargetDirInfo(DownloadFileAssets.GetDownloadFileInfo(ProgramType.SENASYS)));

            // An enum value with no entry falls back to the LANRAVEX_UPDATE entry.
            DownloadFile undefined = DownloadFileAssets.GetDownloadFileInfo((ProgramType)99);
            Assert.Equal(ProgramType.LANRAVEX_UPDATE, undefined.program_type);
            Assert.Equal("lanravex.rar", undefined.program_file);
        }

        [Fact]
        public void GetFileSourceGivesThePageOrEmpty()
        {
            server.Put("sayfa.html", "<p>sayfa</p>");
            Assert.Equal("<p>sayfa</p>", FileDownloader.GetFileSource(site + "/sayfa.html"));
            // A missing page yields an empty string, not an exception.
            Assert.Equal("", FileDownloader.GetFileSource(site + "/yok.html"));

            // With the proxy switched on, a host that does not resolve still works, because the
            // request goes to the fixture acting as proxy.
            FileDownloader.UsingFromProxy = true;
            FileDownloader.ProxyServer = "127.0.0.1";
            FileDownloader.ProxyPort = server.Port.ToString();
            Assert.Equal("<p>sayfa</p>", FileDownloader.GetFileSource("http://updates.example/sayfa.html"));
            FileDownloader.UsingFromProxy = false;

            // isStop makes GetFileSource return empty; it is static, so it is cleared again
            // straight after.
            FileDownloader.isStop = true;
            Assert.Equal("", FileDownloader.GetFileSource(site + "/sayfa.html"));
            FileDownloader.isStop = false;
        }

        [Fact]
        public void DownloadWebFileShowsProgressAndRaisesCompletedOnce()
        {
            // Put returns the bytes as stored, for a byte-for-byte comparison with the download.
            byte[] data = server.Put("prg/dosya.bin", new string('d', 300000));
            string target = Path.Combine(server.Root, "static.bin");
            FileDownloader.progressBar = new ProgressBar();
            FileDownloader.lblMessage = new Label();
            // An address that cannot be parsed returns false instead of throwing.
            Assert.False(FileDownloader.DownloadWebFile("adres değil", target));
            Assert.True(FileDownloader.DownloadWebFile(site + "/prg/dosya.bin", target));
            // The transfer finishes asynchronously, so this waits, pumping messages, until the
            // label shows the completion text.
            UpdateServer.Wait(() => FileDownloader.lblMessage.Text == "İndirme Tamamlandı!");
            Assert.Equal(100, FileDownloader.progressBar.Value);
            Assert.Equal(data, File.ReadAllBytes(target));
            // Clears the static controls so later calls do not write to these ones.
            FileDownloader.progressBar = null;
            FileDownloader.lblMessage = null;

            FileDownloaderWithEvent downloader = new FileDownloaderWithEvent();
            downloader.progressBar = new ProgressBar();
            downloader.TargetFile = Path.Combine(server.Root, "event.bin");
            List<string> completed = new List<string>();
            downloader.ProcessBarCompleted += (sender, e) => completed.Add(e.TargetFile);
            Assert.True(downloader.DownloadWebFile(site + "/prg/dosya.bin", downloader.TargetFile));
            // Waits for the event, then checks that it fired once, with the target path in its
            // args.
            UpdateServer.Wait(() => completed.Count == 1);
            Assert.Equal(new[] { downloader.TargetFile }, completed);
            Assert.Equal(100, downloader.progressBar.Value);
            Assert.Equal(data, File.ReadAllBytes(downloader.TargetFile));
        }

        [Fact]
        public void FindLinksGivesTheHrefsInOrder()
        {
            // An anchor without href gives null in its place; tag case does not matter, and markup
            // inside the link text is ignored.
            Assert.Equal(new[] { "a.html", null, "b/" },
                FileDownloader.FindLinks("<a href=\"a.html\">A</a> <a name=\"x\">X</a><A HREF=\"b/\"><b>B</b></A>"));
        }

        [Fact]
        public void GetLinksCrawlsLevelByLevelWithTheFilters()
        {
            // Two levels, the same-site flag, "skip" excluded and ".zip" required leave only
            // f1.zip and g.zip: skip.zip has the excluded word, f2.txt lacks .zip, and the
            // off-site link is dropped.
            server.Put("p", "<a href=\"/pa1\">1</a><a href=\"/pb1\">2</a><a href=\"http://other.example/dis\">3</a><a href=\"/x\">4</a>");
            server.Put("pa1", "<a href=\"/pa1/f1.zip\">f</a><a href=\"/pa1/skip.zip\">s</a><a href=\"/pa1/f2.txt\">t</a>");
            server.Put("pb1", "<a href=\"/pb1/g.zip\">g</a>");
            Assert.Equal(new[] { site + "/pa1/f1.zip", site + "/pb1/g.zip" },
                Crawl(site + "/p", new[] { "skip" }, new[] { ".zip" }, 2, true, 0));
            // One level with no filters and no site limit keeps the first page's links in page
            // order, including the off-site one.
            Assert.Equal(new[] { site + "/pa1", site + "/pb1", "http://other.example/dis" },
                Crawl(site + "/p", new string[0], new string[0], 1, false, 0));

            server.Put("m", "<a href=\"/m/f.zip\">f</a><a href=\"/mpage\">p</a>");
            server.Put("mpage", "<a href=\"/mpage/deeper\">d</a>");
            // With maxcnt 1 the crawl also yields mpage's deeper link; with 0 only m/f.zip is
            // listed.
            Assert.Equal(new[] { site + "/m/f.zip", site + "/mpage/deeper" },
                Crawl(site + "/m", new string[0], new string[0], 3, true, 1));
            Assert.Equal(new[] { site + "/m/f.zip" },
                Crawl(site + "/m", new string[0], new string[0], 3, true, 0));

            server.Put("d", "<a href=\"http://z.example/\">z</a><a href=\"http://a.example/\">a</a><a href=\"http://b.example/\">b</a><a href=\"http://c.example/\">c</a><a href=\"http://z.example/\">z</a>");
            // The repeated z.example link appears once, and first-seen order is kept (z before a),
            // not sorted.
            Assert.Equal(new[] { "http://z.example/", "http://a.example/", "http://b.example/", "http://c.example/" },
                Crawl(site + "/d", new string[0], new string[0], 1, false, 0));

            // Runs in a task with a 30-second limit, so a crawl that never ends fails the test
            // instead of blocking it; the grid starts with a row whose link is null and a pb1 row.
            Task<string[]> seeded = Task.Run(() => Crawl(site + "/p", new string[0], new string[0], 1, true, 0, null, site + "/pb1"));
            Assert.True(seeded.Wait(30000), "timed out");
            // The null row stays, and the result holds only g.zip from pb1, with none of p's
            // links.
            Assert.Equal(new[] { null, site + "/pb1/g.zip" }, seeded.Result);
        }

        private static string[] Crawl(string url, string[] elseStr, string[] withStr, int level, bool justCurrentSite, long maxcnt, params string[] seed)
        {
            // GetLinks writes into these six columns in this order, and results are read back by
            // the "Link" name.
            DataGridView dg = new DataGridView();
            dg.Columns.Add("Sira", "Sıra");
            dg.Columns.Add("Link", "Link");
            dg.Columns.Add("Bos1", "");
            dg.Columns.Add("Bos2", "");
            dg.Columns.Add("Seviye", "Seviye");
            dg.Columns.Add("Tip", "Tip");
            // Without this the empty new-row placeholder would come back as an extra row.
            dg.AllowUserToAddRows = false;
            foreach (string link in seed)
                dg.Rows.Add(null, link, null, null, null, link == null ? null : "p");
            FileDownloader.GetLinks(dg, url, "", elseStr, withStr, level, justCurrentSite, maxcnt);
            return dg.Rows.Cast<DataGridViewRow>().Select(r => (string)r.Cells["Link"].Value).ToArray();
        }
    }
}
