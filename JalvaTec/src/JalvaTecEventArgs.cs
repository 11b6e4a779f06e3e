/*
 * Event data carrying one target file path; the constructor sets it, it can be replaced later, and
 * it starts as an empty string.
 */
using System;

namespace JalvaTec
{
    public class JalvaTecEventArgs : EventArgs
    {
        private string _targetFile = string.Empty;

        public string TargetFile
        {
            get { return _targetFile; }
            set { _targetFile = value; }
        }

        public JalvaTecEventArgs(string tf)
        {
            this._targetFile = tf;
        }
    }
}
