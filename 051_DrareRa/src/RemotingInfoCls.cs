using System;

namespace DrareRa
{
    /// <summary>
    /// Where the database/server service listens: ViewControl.remotingInfo keeps a copy, and the
    /// event timeline's query (executeDBQueryForSearchParams) connects to it through LocalManager.
    /// </summary>
    public class RemotingInfoCls
    {
        public string ipAddress = "";
        /// <summary>
        /// The TCP port as text; the query parses it to a number.
        /// </summary>
        public string portNumber = "";

        public RemotingInfoCls()
        {
        }

        public RemotingInfoCls(RemotingInfoCls pSource)
        {
            ipAddress = pSource.ipAddress;
            portNumber = pSource.portNumber;
        }
    }
}
