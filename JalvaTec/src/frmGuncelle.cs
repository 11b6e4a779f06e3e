/*
 * Shows a fixed dialog that downloads the program in Program.PROGRAM_TO_DOWNLOAD into that
 * program's target folder and then starts the downloaded file. The constructor only fills the name
 * label. The work begins when the form is first shown: it asks for confirmation unless
 * Program.DOWNLOAD_WITHOUT_CONFIRM is set, creates the folder, and gives the form's progress bar
 * and message label to a FileDownloaderWithEvent. Completion arrives later through the
 * downloader's ProcessBarCompleted event, whose handler launches the file.
 */
using System;
using System.IO;
using System.Windows.Forms;

namespace JalvaTec
{
    public class frmGuncelle : System.Windows.Forms.Form
    {
        private System.Windows.Forms.Label lblProgram;
        private System.Windows.Forms.ProgressBar progressBar;
        private System.Windows.Forms.Label lblMessage;

        /// <summary>
        /// Set in frmGuncelle_Shown; stays null when the user declines the download.
        /// </summary>
        private FileDownloaderWithEvent downloader = null;

        public frmGuncelle()
        {
            InitializeComponent();
            // Program.PROGRAM_TO_DOWNLOAD must be assigned before this form is constructed,
            // because it is read here.
            lblProgram.Text = Program.PROGRAM_TO_DOWNLOAD.program_name;
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.lblProgram = new System.Windows.Forms.Label();
            this.progressBar = new System.Windows.Forms.ProgressBar();
            this.lblMessage = new System.Windows.Forms.Label();
            this.SuspendLayout();
            //
            // lblProgram
            //
            this.lblProgram.Location = new System.Drawing.Point(12, 9);
            this.lblProgram.Name = "lblProgram";
            this.lblProgram.Size = new System.Drawing.Size(410, 30);
            //
            // progressBar
            //
            this.progressBar.Location = new System.Drawing.Point(12, 45);
            this.progressBar.Name = "progressBar";
            this.progressBar.Size = new System.Drawing.Size(410, 23);
            //
            // lblMessage
            //
            this.lblMessage.Location = new System.Drawing.Point(12, 75);
            this.lblMessage.Name = "lblMessage";
            this.lblMessage.Size = new System.Drawing.Size(410, 20);
            //
            // frmGuncelle
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(434, 104);
            this.Controls.Add(this.lblProgram);
            this.Controls.Add(this.progressBar);
            this.Controls.Add(this.lblMessage);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = Properties.Resources.update;
            this.MaximizeBox = false;
            this.Name = "frmGuncelle";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "JalvaTec";
            this.Shown += new System.EventHandler(this.frmGuncelle_Shown);
            this.ResumeLayout(false);

        }
        #endregion

        /// <summary>
        /// Runs on Shown rather than in the constructor, so the dialog is already on screen when
        /// the question and the download start.
        /// </summary>
        private void frmGuncelle_Shown(object sender, EventArgs e)
        {
            DownloadFile df = Program.PROGRAM_TO_DOWNLOAD;
            // The flag short-circuits the question; any answer other than Yes closes the form
            // before anything is created or fetched.
            if (!Program.DOWNLOAD_WITHOUT_CONFIRM &&
                MessageBox.Show(df.program_name + " indirilsin mi?", "Onay", MessageBoxButtons.YesNo, MessageBoxIcon.Question) != DialogResult.Yes)
            {
                Close();
                return;
            }

            string targetDir = DownloadFileAssets.GetTargetDirInfo(df);
            // Does nothing if the folder already exists; it is needed so the target file can be
            // written.
            Directory.CreateDirectory(targetDir);

            downloader = new FileDownloaderWithEvent();
            downloader.progressBar = progressBar;
            downloader.lblMessage = lblMessage;
            downloader.TargetFile = Path.Combine(targetDir, df.program_file);
            downloader.ProcessBarCompleted += new FileDownloadCompletedEventHandler(downloader_ProcessBarCompleted);

            // A false return means the download could not start; a true return means it is under
            // way, and completion comes through the event.
            if (!downloader.DownloadWebFile(df.download_from, downloader.TargetFile))
                MessageBox.Show(df.program_name + " indirilemedi!", "Hata", MessageBoxButtons.OK, MessageBoxIcon.Error);
        }

        /// <summary>
        /// Starts the file named in the event args, which is the TargetFile set above.
        /// </summary>
        private void downloader_ProcessBarCompleted(object sender, JalvaTecEventArgs e)
        {
            ProcessManager.StartProcess(e.TargetFile);
        }
    }
}
