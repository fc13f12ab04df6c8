/*
 * Serializable username and password pair. PopulateDeviceControllers passes it with each model 400
 * request.
 */
using System;

namespace com.mivibex.BeltaLin
{
    [Serializable]
    public class loginInfo
    {
        private string _username;
        private string _password;

        public loginInfo(string user, string pwd)
        {
            username = user;
            password = pwd;
        }

        public string username
        {
            get { return _username; }
            set { _username = value; }
        }
        public string password
        {
            get { return _password; }
            set { _password = value; }
        }

    }
}
