/*
 * Pairs a window title with a process name; ListAllApplications creates one for each process with
 * a non-empty main window title. It is Serializable, and the parameterless constructor lets
 * XmlSerializer create instances.
 */
using System;
using System.Xml.Serialization;

namespace JalvaTec
{
    [Serializable()]
    public class UserApplication
    {
        private string _windowTitle;
        private string _processName;

        public string WindowTitle
        {
            get { return _windowTitle; }
            set { _windowTitle = value; }
        }

        public string ProcessName
        {
            get { return _processName; }
            set { _processName = value; }
        }

        public UserApplication()
        {

        }
        public UserApplication(string wTitle, string pName)
        {
            this._windowTitle = wTitle;
            this._processName = pName;
        }
    }
}
