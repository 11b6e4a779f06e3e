/*
 * Mutable record describing one downloadable item: its ProgramType, display name, a version
 * string, the file name, the source URL and a target subfolder. DownloadFileAssets builds these
 * and works out the target folder from download_to.
 */
namespace JalvaTec
{
    public class DownloadFile
    {

        private ProgramType _program_type; 
        private string _program_name;
        private string _program_surum;
        private string _program_file;
        private string _download_from;
        /// <summary>
        /// Relative suffix, such as a backslash-led folder name, that GetTargetDirInfo appends to
        /// the application directory; empty means the application directory itself.
        /// </summary>
        private string _download_to;

        public ProgramType program_type
        {
            get { return _program_type; }
            set { _program_type = value; }
        }

        public string program_name
        {
            get { return _program_name; }
            set { _program_name = value; }
        }
        public string program_surum
        {
            get { return _program_surum; }
            set { _program_surum = value; }
        }

        public string program_file
        {
            get { return _program_file; }
            set { _program_file = value; }
        }

        public string download_from
        {
            get { return _download_from; }
            set { _download_from = value; }
        }

        public string download_to
        {
            get { return _download_to; }
            set { _download_to = value; }
        }


        public DownloadFile()
        {

        }

        /// <summary>
        /// Sets neither program_name nor program_surum; callers assign the display name afterwards.
        /// </summary>
        public DownloadFile(ProgramType program_type, string program_file, string download_from, string download_to)
        {
            this._program_type = program_type; 
            this._program_file = program_file;
            this._download_from = download_from;
            this._download_to = download_to;

        }
    }
}
