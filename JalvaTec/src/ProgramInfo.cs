/*
 * Public-field data holders: a program record with id, name, version, link and description, and a
 * result code with a message. ProcessResult is created up front, so it is non-null after
 * construction.
 */
namespace JalvaTec
{
    public class ProgramInfo
    {
        public string id = null;
        public string program_ad = null;
        public string surum = null;
        public string link1 = null;
        public string aciklama = null;

        public ClientAjaxResult ProcessResult = new ClientAjaxResult();

        public ProgramInfo()
        {
        }
    }

    public class ClientAjaxResult
    {
        public int ResultCode;
        public string ResultInfo;

        public ClientAjaxResult() { }
    }
}
