using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Microsoft.Win32;
using System.Net.Sockets;
using System.Net;

namespace PelneMex
{
    /// <summary>
    /// Lib having common methods related to Networking
    /// </summary>
    public class CommonNetworkingLib
    {
        #region Constants
        private const string RTSP_SESSION_ID_KEY_NAME = @"RTSP_Session_Ids";
        private const string MODULE_NAME = @"DranoRo";
        private const int WAIT_TIMEOUT_AFTER_TCP_SEND = 50;
        private const int TCP_CLIENT_READ_TIMEOUT = 200;
        #endregion
        #region Variables
        private static object syncObj = new object();
        #endregion Variables
        public static TcpClient mTcpClient;
        #region Private_Methods
        /// <summary>
        /// Check if the given host is up
        /// </summary>
        /// <param name="tcpClient"></param>
        /// <param name="host_IP_addr"></param>
        /// <param name="port"></param>
        /// <returns></returns>
        private static bool isHostReachable(TcpClient tcpClient, string host_IP_addr, int port)
        {
            bool isHostOK = false;
            string meth_name = @"isHostReachable";
            // IPAddress.Parse runs outside the try, so a host name or malformed address throws to
            // the caller instead of returning false. The host must be an IP literal.
            IPEndPoint endPt = new IPEndPoint(IPAddress.Parse(host_IP_addr), port);
            try
            {
                tcpClient.Connect(endPt);
                isHostOK = tcpClient.Connected; ;
            }
            catch (SocketException sockExep)
            {
                CommonLib.logError(MODULE_NAME, meth_name, sockExep);
            }
            catch (ObjectDisposedException disExep)
            {
                CommonLib.logError(MODULE_NAME, meth_name, disExep);
            }
            catch (Exception exp)
            {
                CommonLib.logError(MODULE_NAME, meth_name, exp);
            }
            return isHostOK;
        }
        #endregion Private_Methods
        #region Public_Methods
        /// <summary>
        /// Method which closes all RTSP sessions in a Dictionary.
        /// The Key in dictionary is the RTSP Session ID, Value is the RTSP session URL.
        /// </summary>
        /// <param name="in_session_info"></param>
        /// <param name="path">Registry path from where the RTSP session info is read from</param>
        public static void closeRTSPSessions(Dictionary<string, string> in_session_info, string path, bool async)
        {
            // Nothing can be done only when both inputs are missing. A null dictionary alone still
            // works, because the sessions are then read from the cache.
            if (in_session_info == null && string.IsNullOrEmpty(path) == true)
            {
                return;
            }
            object[] arrParams = new object[2];
            arrParams[0] = in_session_info;
            arrParams[1] = path;
            if (async)
            {
                if (in_session_info != null  && in_session_info.Count > 0)
                {
                    // The background thread gets its own copy, so the caller may change or clear
                    // its dictionary after this returns.
                    arrParams[0] = getCopyOfSessionInfo(in_session_info);
                }
                // In async mode this returns at once. Failures are only logged and never reported
                // back to the caller.
                System.Threading.ThreadPool.QueueUserWorkItem(new System.Threading.WaitCallback(_closeRTSPSessions), arrParams);
            }
            else
            {
                _closeRTSPSessions(arrParams);
            }
        }

        /// <summary>
        /// Read the RTSP session id from cache, if any, for the given path.
        /// The Key in dictionary is the RTSP Session ID, Value is the RTSP session URL.
        /// </summary>
        /// <returns></returns>
        public static Dictionary<string, string> getCachedRTSPSessionInfo(string path)
        {
            try
            {
                // This converts the caller's path into the relative subkey that ends in
                // RTSP_Session_Ids. Any hive other than the current user yields null.
                if (setRegistryPath(ref path) != true)
                {
                    return null;
                }
            }
            catch (Exception genExp)
            {
                CommonLib.logError(MODULE_NAME, @"_closeRTSPSessions", genExp);
                return null;
            }
            string meth_name = @"getCachedRTSPSessions";
            Dictionary<string, string> cached_session_id = null;
            try
            {
                RegistryKey regKey = Registry.CurrentUser.OpenSubKey(path);
                // A missing key or a key with no values returns null, not an empty dictionary.
                if (regKey != null && regKey.ValueCount > 0)
                {
                    cached_session_id = new Dictionary<string, string>();
                    string[] arr_names = regKey.GetValueNames();
                    for (int i = 0; i < arr_names.Length; i++)
                    {
                        string name = arr_names[i];
                        // Registry value names are unique within a key, so Add cannot hit a
                        // duplicate key here.
                        cached_session_id.Add(name, regKey.GetValue(name).ToString());
                    }
                }
            }
            catch (ArgumentNullException argNullExp)
            {
                CommonLib.logError(MODULE_NAME, meth_name, argNullExp);
            }
            catch (ArgumentException argExp)
            {
                CommonLib.logError(MODULE_NAME, meth_name, argExp);
            }
            catch (ObjectDisposedException dispObjExp)
            {
                CommonLib.logError(MODULE_NAME, meth_name, dispObjExp);
            }
            catch (System.Security.SecurityException secExp)
            {
                CommonLib.logError(MODULE_NAME, meth_name, secExp);
            }
            catch (UnauthorizedAccessException accessExp)
            {
                CommonLib.logError(MODULE_NAME, meth_name, accessExp);
            }
            catch (Exception exp)
            {
                CommonLib.logError(MODULE_NAME, meth_name, exp);
            }
            return cached_session_id;
        }
        #endregion Public_Methods

        /// <summary>
        /// Add a set of RTSP session info to cache. The Keys and Values of the dictionary given is added to the registry path 
        /// </summary>
        /// <param name="session_info"></param>
        public static void addRTSPSessionInfoToCache(Dictionary<string, string> session_info, string path, bool async)
        {
            modifyRTSPSessionInfoCache("ADD", session_info, path, async);
        }

        /// <summary>
        /// Remove a set of cached RTSP session info from cache
        /// </summary>
        /// <param name="sessionInfo"></param>
        public static void removeCachedRTSPSessionInfo(Dictionary<string, string> session_info, string path, bool async)
        {
            modifyRTSPSessionInfoCache("REMOVE", session_info, path, async);
        }

        /// <summary>
        /// Self contained method. Takes in session information and path as tuple.
        /// Gets the current active RTSP session from cache and closes the RTSP sessions.
        /// On successful completion, the RTSP session entries are deleted from the cache.
        /// </summary>
        /// <param name="in_session_info"></param>
        private static void _closeRTSPSessions(object obj_session_info)
        {
            object[] arr_obj = (object[])obj_session_info;
            Dictionary<string, string> in_session_info = arr_obj[0] as Dictionary<string, string>;
            string in_path = (string)arr_obj[1];
            if (in_session_info == null)
            {
                if (string.IsNullOrEmpty(in_path) == true)
                {
                    return;
                }
                // With no dictionary given, the sessions to close are read from the registry cache
                // under the path. A null result is passed on, and teardown returns null for it.
                in_session_info = getCachedRTSPSessionInfo(in_path);
            }
            Dictionary<string, string> out_session_info = issueRTSPTeardown(in_session_info);
            // Removal runs synchronously on this thread, after all teardowns have finished. An
            // empty path or empty result makes this a no-op.
            modifyRTSPSessionInfoCache("REMOVE", out_session_info, in_path, false);
        }

        /// <summary>
        /// Add RTSP session info in the given reg path
        /// </summary>
        /// <param name="action"></param>
        /// <param name="session_info"></param>
        private static void modifyRTSPSessionInfoCache(string action, Dictionary<string, string> session_info, string path, bool async)
        {
            // Empty input or an empty path leaves the registry untouched, both sync and async.
            if (session_info == null || session_info.Count == 0 || string.IsNullOrEmpty(path) != false)
            {
                return;
            }
            object[] arr_obj = new object[3];
            arr_obj[0] = action;
            arr_obj[1] = session_info;
            arr_obj[2] = path;
            if (async)
            {
                // The copy is taken before queuing, so the queued work never sees later changes
                // the caller makes to its dictionary.
                arr_obj[1] = getCopyOfSessionInfo(session_info);
                System.Threading.ThreadPool.QueueUserWorkItem(new System.Threading.WaitCallback(_modifyRTSPSessionInfoCache), arr_obj);
            }
            else
            {
                _modifyRTSPSessionInfoCache(arr_obj);
            }

        }

        /// <summary>
        /// Add or Remove the give Key-Value info(RTSP session info) into the sepcified path in 
        /// the Current_User registry.
        /// </summary>
        /// <param name="action"></param>
        /// <param name="session_info"></param>
        /// <param name="path"></param>
        private static void _modifyRTSPSessionInfoCache(object obj_session_info)
        {
            object[] arr_obj = (object[])obj_session_info;
            string action = (string)arr_obj[0];
            Dictionary<string, string> session_info = arr_obj[1] as Dictionary<string, string>;
            string path = (string)arr_obj[2];
            if (string.IsNullOrEmpty(action) == false && session_info != null && string.IsNullOrEmpty(path) == false)
            {
                string meth_name = @"modifyRTSPSessionIdToCache_" + action;
                try
                {
                    if (setRegistryPath(ref path) != true)
                    {
                        return;
                    }
                }
                catch (Exception genExp)
                {
                    CommonLib.logError(MODULE_NAME, meth_name, genExp);
                    return;
                }
                // Any action containing "ADD" (in any case) adds. Every other action, including
                // "REMOVE", deletes.
                int is_add_action = action.ToUpper().Contains("ADD") ? 1 : 0;
                try
                {
                    if (is_add_action == 1)
                    {
                        // Registry writes and dictionary copies share one lock, so add and remove
                        // work queued from several threads never interleaves.
                        lock (syncObj)
                        {
                            RegistryKey regKey = Registry.CurrentUser.CreateSubKey(path);
                            if (regKey != null)
                            {
                                foreach (KeyValuePair<string, string> kvp in session_info)
                                {
                                    // SetValue overwrites an existing value of the same name, so
                                    // adding an id again just replaces its URL.
                                    regKey.SetValue(kvp.Key, kvp.Value);
                                }
                            }
                        }
                    }
                    else
                    {
                        lock (syncObj)
                        {
                            // CreateSubKey opens the key, or creates it if it does not exist, so
                            // removal never fails on a missing key.
                            RegistryKey regKey = Registry.CurrentUser.CreateSubKey(path);
                            if (regKey != null)
                            {
                                foreach (KeyValuePair<string, string> kvp in session_info)
                                {
                                    // Passing false means a session id that is not cached is
                                    // ignored instead of throwing.
                                    regKey.DeleteValue(kvp.Key, false);
                                }
                            }
                        }

                    }
                }
                catch (ArgumentNullException argNullExp)
                {
                    CommonLib.logError(MODULE_NAME, meth_name, argNullExp);
                }
                catch (ArgumentException argExp)
                {
                    CommonLib.logError(MODULE_NAME, meth_name, argExp);
                }
                catch (ObjectDisposedException dispObjExp)
                {
                    CommonLib.logError(MODULE_NAME, meth_name, dispObjExp);
                }
                catch (System.Security.SecurityException secExp)
                {
                    CommonLib.logError(MODULE_NAME, meth_name, secExp);
                }
                catch (UnauthorizedAccessException accessExp)
                {
                    CommonLib.logError(MODULE_NAME, meth_name, accessExp);
                }
                catch (Exception exp)
                {
                    CommonLib.logError(MODULE_NAME, meth_name, exp);
                }
            }
        }


        /// <summary>
        /// Issue RTSP Teardown to each value in the dictionary. Return key-value pair for only the successful calls.
        /// </summary>
        /// <param name="session_info"></param>
        /// <returns></returns>
        private static Dictionary<string, string> issueRTSPTeardown(Dictionary<string, string> session_info)
        {
            if (session_info == null)
            {
                return null;
            }

            string meth_name = @"issueRTSPTeardown";
            Dictionary<string, string> close_session_info = new Dictionary<string, string>();
            foreach (KeyValuePair<string, string> kvp in session_info)
            {
                // Each entry has its own try, so a bad URL or an unreachable decoder is logged and
                // skipped without stopping the remaining sessions.
                try
                {
                    // Keys are session ids and values are RTSP URLs. The URL's host and port pick
                    // the decoder to connect to.
                    Uri rtspAddr = new Uri(kvp.Value);
                    using (TcpClient _tcpClient = new TcpClient())
                    {
                    _tcpClient.ReceiveTimeout = TCP_CLIENT_READ_TIMEOUT;
                    if (isHostReachable(_tcpClient, rtspAddr.Host, rtspAddr.Port))
                    {
                        if (doRTSPTeardown(_tcpClient, kvp.Value, kvp.Key) == true)
                        {
                            // Only sessions whose teardown reply passed the checks are returned.
                            // The caller removes exactly these from the cache, so failed ones stay
                            // cached for a later attempt.
                            close_session_info.Add(kvp.Key, kvp.Value);
                        }
                    }
                    }
                }
                catch (ArgumentNullException argNullExp)
                {
                    CommonLib.logError(MODULE_NAME, meth_name, argNullExp);
                }
                catch (UriFormatException uriFormExp)
                {
                    CommonLib.logError(MODULE_NAME, meth_name, uriFormExp);
                }
                catch (SocketException sockExep)
                {
                    CommonLib.logError(MODULE_NAME, meth_name, sockExep);
                }
                catch (Exception genExp)
                {
                    CommonLib.logError(MODULE_NAME, meth_name, genExp);
                }
            }
            return close_session_info;
        }

        /// <summary>
        /// Execute RTSP Teardown and return true if the response is 200 Ok. Else false.
        /// </summary>
        /// <param name="tcpClient"></param>
        /// <param name="sessionId"></param>
        /// <returns></returns>
        private static bool doRTSPTeardown(TcpClient tcpClient, string rtspUrl, string sessionId)
        {
            bool isTeardownOk = false;
            string meth_name = @"doRTSPTeardown";
            try
            {
                // Each teardown goes out on its own new connection, so a fixed CSeq of 4 is sent
                // every time.
                int rtsp_seq = 4;
                /*
                 * Ref: https://en.wikipedia.org/wiki/Real_Time_Streaming_Protocol
                 * */
                string rtspRequest = @"TEARDOWN " + rtspUrl + " RTSP/1.0" + "\r\n" + @"CSeq: " + rtsp_seq  +"\r\n" + @"Session: " + sessionId + "\r\n" + "\r\n";
                //  Translate the passed message into ASCII and store it as a Byte array.
                Byte[] data = System.Text.Encoding.ASCII.GetBytes(rtspRequest);
                NetworkStream stream = tcpClient.GetStream();
                // Send the message to the connected TcpServer.
                stream.Write(data, 0, data.Length);
                // This gives the decoder time to send its reply before the read loop checks
                // DataAvailable. Without it, the loop could stop after the first chunk.
                System.Threading.Thread.Sleep(WAIT_TIMEOUT_AFTER_TCP_SEND);
                isTeardownOk = checkTeardownResponse(stream);
            }
            catch (SocketException sockExep)
            {
                CommonLib.logError(MODULE_NAME, meth_name, sockExep);
            }
            return isTeardownOk;
        }

        /// <summary>
        /// Close the tcp streams and the TcpClient
        /// </summary>
        private static void closeTcpClientStreams()
        {
            if (mTcpClient != null)
            {
                if (mTcpClient.Connected)
                {
                    // The stream is closed only while connected, because GetStream throws on a
                    // client that is not connected.
                    mTcpClient.GetStream().Close();
                }
                mTcpClient.Close();
            }
        }

        /// <summary>
        /// Return true if the response is 200 Ok
        /// </summary>
        /// <param name="stream"></param>
        /// <returns></returns>
        private static bool checkTeardownResponse(NetworkStream stream)
        {
            // The result starts as true and becomes false only when a non-empty response is
            // missing one of the check words.
            bool isTeardownOk = true;
            string response = "";
            /* Buffer to store the response bytes.*/
            if (stream.CanRead)
            {
                Byte[] data = new Byte[8192];
                // Read the RTSP response and store them.
                do
                {
                    // The client's ReceiveTimeout of 200 ms bounds how long this Read can block. A
                    // timeout surfaces as an exception to the caller.
                    stream.Read(data, 0, data.Length);
                    // The whole buffer is converted each pass, not just the bytes read. The word
                    // checks below only need the words to be present somewhere in the text.
                    response += new string(System.Text.Encoding.ASCII.GetChars(data));
                    // Read response will look like this:
                    /*
                     * RTSP/1.0 200 OK
                        CSeq: 4
                        Session: 9876543210
                     
                         * */
                } while (stream.DataAvailable);
            }
            /* Check for 200 OK and Session in the string*/
            if (string.IsNullOrEmpty(response).Equals(false))
            {
                response = response.ToUpper();
                // Both sides are upper-cased before comparing, so "Session" matches "SESSION" or
                // "session" in the reply.
                string[] checkWords = new string[] { "RTSP", "200 OK", "Session" };
                foreach (string word in checkWords)
                {
                    if (response.Contains(word.ToUpper()).Equals(false))
                    {
                        /*On first failed check break out of the check*/
                        isTeardownOk = false;
                        break;
                    }
                }
            }
            return isTeardownOk;
        }

        /// <summary>
        /// Check and prepare the sub key path for Registry. Return true if the operation is success.
        /// </summary>
        /// <param name="reg_path"></param>
        private static bool setRegistryPath(ref string reg_path)
        {
            // Worked example: "HKEY_CURRENT_USER\Foo\Bar" becomes "Foo\Bar", then
            // "Software\Foo\Bar", and finally "Software\Foo\Bar\RTSP_Session_Ids". Any other hive
            // returns false, because only the current user's registry is opened.
            string tmp_reg_path = reg_path.Trim().ToUpper();
            /* Remove hive root based on reg path given */
            if (tmp_reg_path.Contains("HKEY_"))
            {
                if (tmp_reg_path.Contains(@"HKEY_CURRENT_USER").Equals(true))
                {
                    // The upper-cased copy is used only for the checks. The caller's path is
                    // trimmed on its original text, so its letter case is kept.
                    tmp_reg_path = tmp_reg_path.Replace(@"HKEY_CURRENT_USER\", "").Trim();
                    int hive_pos = reg_path.ToUpper().IndexOf(@"HKEY_CURRENT_USER\");
                    if (hive_pos >= 0)
                    {
                        reg_path = reg_path.Substring(hive_pos + @"HKEY_CURRENT_USER\".Length).Trim();
                    }
                }
                else
                {
                    return false;
                }
            }
            // This test runs on the upper-cased copy, so "software\x" or "SOFTWARE\x" is kept as
            // given and not prefixed a second time.
            if (tmp_reg_path.StartsWith(@"SOFTWARE").Equals(false))
            {
                reg_path = @"Software\"+reg_path;
            }
            /* Append the relative path for RTSP cache info storage*/
            reg_path += @"\" + RTSP_SESSION_ID_KEY_NAME;
            return true;
        }

        /// <summary>
        /// Remove the desired words from registry path
        /// </summary>
        /// <param name="path"></param>
        /// <param name="words_to_remove"></param>
        private static void stripRegistryPath(ref string path, string words_to_remove, bool anyPosition)
        {
            // With anyPosition, every occurrence is removed. Otherwise the text must start with
            // the words, but Replace still removes every occurrence.
            if (anyPosition)
            {
                if (path.Contains(words_to_remove))
                {
                    path = path.Replace(words_to_remove, "").Trim();
                }
            }
            else
            {
                if (path.StartsWith(words_to_remove))
                {
                    path = path.Replace(words_to_remove, "").Trim();
                }
            }
        }

        /// <summary>
        /// Lock the lock object and create a multithreaded safe copy of the session info
        /// </summary>
        /// <param name="in_session_info"></param>
        /// <returns></returns>
        private static Dictionary<string, string> getCopyOfSessionInfo(Dictionary<string, string> in_session_info)
        {   // Lock the lock object and create a copy of the session info
            Dictionary<string, string> in_copy;
            // Copying under the shared lock keeps a copy from interleaving with registry updates
            // done under the same lock.
            lock (syncObj)
            {
                in_copy = new Dictionary<string, string>();
                foreach (KeyValuePair<string, string> kvp in in_session_info)
                {
                    in_copy.Add(kvp.Key, kvp.Value);
                }
                return in_copy;
            }
        }
    }
}
