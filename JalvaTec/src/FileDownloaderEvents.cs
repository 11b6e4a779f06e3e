/*
 * Downloads web content for one instance: GetFileSource fetches a page as a string, and
 * DownloadWebFile starts an asynchronous file download whose progress and completion callbacks
 * update the instance's progressBar and lblMessage. The proxy fields, UI controls, TargetFile and
 * isFired are shared between the starting call and those callbacks, so they must be set before
 * DownloadWebFile is called. When progress reaches 100, ProcessBarCompleted is raised with the
 * current TargetFile. A reused instance needs isFired reset first.
 */
using System;
using System.Net;
using System.ComponentModel;
using System.Windows.Forms;

namespace JalvaTec
{
    public delegate void FileDownloadCompletedEventHandler(object sender, JalvaTecEventArgs e);


    /// <summary>
    /// Instance variant of FileDownloader that also raises ProcessBarCompleted.
    /// </summary>
    public class FileDownloaderWithEvent
    {

        /// <summary>
        /// Subscribe before starting the download, because the event is raised from the progress
        /// callback.
        /// </summary>
        public event FileDownloadCompletedEventHandler ProcessBarCompleted;

        public ProgressBar progressBar = null;
        public Label lblMessage = null;
        public string TempFile = null;
        /// <summary>
        /// Only GetFileSource checks this flag; DownloadWebFile starts regardless of it.
        /// </summary>
        public bool isStop = false;

        #region Proxy
        public bool UsingFromProxy;
        public string ProxyServer;
        public string ProxyPort;
        #endregion

        #region FileSource
        /// <summary>
        /// Verilen url teki dosyayı dönterir.
        /// </summary>
        public string GetFileSource(string url)
        {
            try
            {
                if (isStop) return "";
                WebClient wc = new WebClient();
                // A ProxyPort that does not parse as an integer throws here, and the catch turns
                // that into an empty string.
                if (this.UsingFromProxy)
                    wc.Proxy = new WebProxy(this.ProxyServer, int.Parse(this.ProxyPort));

                return wc.DownloadString(new Uri(url));
            }
            catch
            {
                // A failed fetch returns the same value as an empty page.
                return "";
            }
        }

        /// <summary>
        /// Upadate Dosyalarındakileri indiriyoruz.
        /// </summary>
        public bool DownloadWebFile(string url, string tarPath)
        {
            try
            {
                WebClient client = new WebClient();
                // A bad ProxyPort or URL throws before the download starts, so the method returns
                // false.
                if (this.UsingFromProxy)
                    client.Proxy = new WebProxy(this.ProxyServer, int.Parse(this.ProxyPort));

                client.DownloadFileCompleted += new AsyncCompletedEventHandler(Completed);
                client.DownloadProgressChanged += new DownloadProgressChangedEventHandler(ProgressChanged);
                // Only the start of the download is reported by the return value.
                client.DownloadFileAsync(new Uri(url), tarPath);


                client.Dispose();

                return true;
            }
            catch
            {
                return false;
            }

        }

        public string TargetFile
        {
            get
            {
                return _targetFile;
            }
            set
            {
                _targetFile = value;
            }
        }

        /// <summary>
        /// Starts empty, so the event carries an empty string unless TargetFile was set.
        /// </summary>
        private string _targetFile = string.Empty;

        private void Completed(object sender, AsyncCompletedEventArgs e)
        {
            // A null Error means the download succeeded; otherwise the label shows the failure
            // message.
            if (lblMessage != null)
                lblMessage.Text = e.Error == null ? "İndirme Tamamlandı!" : "İndirme Hatası: " + e.Error.Message;
        }

        /// <summary>
        /// Ensures ProcessBarCompleted fires once per instance; reset it before reusing the object
        /// for another download.
        /// </summary>
        public bool isFired = false;

        private void ProgressChanged(object sender, DownloadProgressChangedEventArgs e)
        {
            if (progressBar != null)
            {
                progressBar.Value = e.ProgressPercentage;
                if (lblMessage != null)
                    lblMessage.Text = "% " + e.ProgressPercentage.ToString() + " tamamlandı";
                // The event fires from progress reaching 100, not from the completed callback, and
                // only when progressBar is set.
                if (e.ProgressPercentage == 100 && isFired == false)
                {
                    isFired = true;
                    OnProcessBarCompleted(new JalvaTecEventArgs(_targetFile));
                }
            }
        }

        protected virtual void OnProcessBarCompleted(JalvaTecEventArgs e)
        {
            // With no subscribers the event is silently skipped.
            if (ProcessBarCompleted != null) ProcessBarCompleted(this, e);
        }
        #endregion

    }
}
