/*
 * Pairs a process name with its id, held as a string. ListAllProcesses fills these, and
 * KillAllProcessByName parses the id back with int.Parse. It is marked Serializable and has a
 * parameterless constructor for serializers.
 */
using System;
using System.Xml.Serialization;

namespace JalvaTec
{
    [Serializable()]
    public class UserProcess
    {

        private string _processName;
        private string _processId;


        public string ProcessName
        {
            set { _processName = value; }
            get { return _processName; }
        }

        public string ProcessId
        {
            set { _processId = value; }
            get { return _processId; }
        }

        public UserProcess()
        {
            
        }

        public UserProcess(string pName, string pId)
        {
            this._processName = pName;
            this._processId = pId;
        }


    }
}
