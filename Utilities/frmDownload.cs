/*
 * Downloads one file to a local path while showing its progress in a modal dialog. Loading the
 * form starts an asynchronous WebClient download, and the client's events move the progress bar
 * and close the form. Result tells the caller, such as SQLServer.InstallSQLExpress, whether the
 * file arrived. It should be read after ShowDialog returns.
 */
using System;
using System.Windows.Forms;
using System.Net;

namespace Utilities
{
    public partial class frmDownload : Form
    {
        //----------------------------------------------
        // A form class that downloads a file and
        // displays a progress bar during the process.
        //----------------------------------------------
        private string Source;
        private string Destination;
        private WebClient Client;
        /// <summary>
        /// Stays false until the completion handler sees a download that finished without error or
        /// cancellation.
        /// </summary>
        public bool Result;
        public frmDownload(string SourceFile, string DestinationFile)
        {
            InitializeComponent();
            Source = SourceFile;
            Destination = DestinationFile;
        }

        //---------
        // Events.
        //---------
        private void frmDownload_Load(object sender, EventArgs e)
        {
            // Showing the form before starting lets the progress bar appear while the download
            // runs in the background.
            this.Show();
            StartDownload();
        }
        private void StartDownload()
        {
            try
            {
                progressBar1.Value = 0;
                progressBar1.Maximum = 100;
                // User webclient to download the file.
                Client = new WebClient();
                Client.DownloadFileCompleted += new System.ComponentModel.AsyncCompletedEventHandler(Client_DownloadFileCompleted);
                Client.DownloadProgressChanged += new DownloadProgressChangedEventHandler(Client_DownloadProgressChanged);
                Uri URL = new Uri(Source);
                // Returns at once; the progress and completion events then drive the form until it
                // closes.
                Client.DownloadFileAsync(URL, Destination);
            }
            catch
            {
                Result = false;
                this.Close();
            }
        }
        private void Client_DownloadProgressChanged(object sender, DownloadProgressChangedEventArgs e)
        {
            // Normal event to alert us that the download progress changed.
            progressBar1.Value = e.ProgressPercentage;
        }
        private void Client_DownloadFileCompleted(object sender, System.ComponentModel.AsyncCompletedEventArgs e)
        {
            // Normal event that alerts us when the download finishes.
            progressBar1.Value = progressBar1.Maximum;
            // For example, a network failure sets Error and a user cancel sets Cancelled; either
            // one leaves Result false.
            Result = e.Error == null && !e.Cancelled;
            this.Close();
        }
        private void btnCancel_Click(object sender, EventArgs e)
        {
            // CancelAsync also makes WebClient raise DownloadFileCompleted with Cancelled set, so
            // the completion handler leaves Result false as well.
            Client.CancelAsync();
            Result = false;
            this.Close();
        }
    }
}
