// Stand-in (not the product's code): the database service published as "RemoteDbManager" that
// Mivibex.Lib.LocalManager calls through IDatabaseManager. The real one sits on a SQL Server
// database; this one keeps its tables in memory for as long as the host runs.
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using LorlaTra.CamData;
using Mivibex.Lib;

namespace RemotingHost
{
    public class RemoteDbManager : MarshalByRefObject, IDatabaseManager
    {
        private readonly object sync = new object();
        private readonly DataTable events = new DataTable("events");
        private readonly Dictionary<string, string> vzmdRegions = new Dictionary<string, string>();
        private readonly DataTable userActions = new DataTable("user_app_actions");
        private readonly DataTable accessCards = new DataTable("access_cards");
        private readonly List<string> zervers = new List<string>();
        private readonly Dictionary<string, DeviceAssocInfo> deviceAssocs = new Dictionary<string, DeviceAssocInfo>();
        private readonly Subscribers subscribers = new Subscribers();

        public RemoteDbManager()
        {
            // The columns that VZAlert(DataRow) reads.
            events.Columns.Add("event_id", typeof(string));
            events.Columns.Add("cam_index", typeof(int));
            events.Columns.Add("zerver_ip", typeof(string));
            events.Columns.Add("event_time", typeof(DateTime));
            events.Columns.Add("event_category", typeof(string));
            events.Columns.Add("event_ack_time", typeof(DateTime));
            events.Columns.Add("event_message", typeof(string));

            userActions.Columns.Add("app_name", typeof(string));
            userActions.Columns.Add("user_name", typeof(string));
            userActions.Columns.Add("user_action", typeof(string));
            userActions.Columns.Add("action_type", typeof(int));
            userActions.Columns.Add("action_time", typeof(DateTime));
            userActions.Columns.Add("workstation_ip", typeof(string));

            accessCards.Columns.Add("card_id", typeof(string));
            accessCards.Columns.Add("card_holder", typeof(string));
        }

        public override object InitializeLifetimeService()
        {
            return null;
        }

        /// <summary>Registers an access card; the host fills the card table from its command line.</summary>
        public void addAccessCard(string cardId, string cardHolder)
        {
            lock (sync) accessCards.Rows.Add(cardId, cardHolder);
        }

        public event MessageArrivedHandler MessageArrived
        {
            add { subscribers.Add(value); }
            remove { subscribers.Remove(value); }
        }

        public void BroadCastMessage(string msg)
        {
            subscribers.Send(enumMsgType.String, msg);
        }

        #region events
        public bool insertEventDetails(string event_id, short device_idx, string controller_ip, DateTime event_time, string event_category, string event_message)
        {
            lock (sync)
            {
                if (findEvent(event_id) != null) return false;
                events.Rows.Add(event_id, device_idx, controller_ip, event_time, event_category, DBNull.Value, event_message);
                return true;
            }
        }

        public List<DeviceAlert> getEventDetailsStoredProc(DateTime ldtStartTime, DateTime ldtEndTime, bool pbSortAsc, int camIndex, string strZerverIp)
        {
            lock (sync)
            {
                var rows = events.Rows.Cast<DataRow>().Where(r => (int)r["cam_index"] == camIndex && (string)r["zerver_ip"] == strZerverIp
                    && (DateTime)r["event_time"] >= ldtStartTime && (DateTime)r["event_time"] <= ldtEndTime);
                return sortByTime(rows, pbSortAsc).Select(r => (DeviceAlert)new VZAlert(r)).ToList();
            }
        }

        public List<VZAlert> getEventsResultSortedList(VZEventQuery ipQuery)
        {
            lock (sync) return query(ipQuery).Select(r => new VZAlert(r)).ToList();
        }

        /// <summary>The events of the query that have a motion-detection entry; piGetCount gets their number.</summary>
        public List<DeviceAlert> getVZMDDetails(VZEventQuery ipQuery, ref int piGetCount)
        {
            lock (sync)
            {
                List<DeviceAlert> found = query(ipQuery).Where(r => vzmdRegions.ContainsKey((string)r["event_id"]))
                    .Select(r => (DeviceAlert)new VZAlert(r)).ToList();
                piGetCount = found.Count;
                return found;
            }
        }

        public bool editVZMDEvents(enumDbOperation pDbOperation, string mStrAlertId, string Region)
        {
            lock (sync)
            {
                switch (pDbOperation)
                {
                    case enumDbOperation.Insert:
                        if (findEvent(mStrAlertId) == null || vzmdRegions.ContainsKey(mStrAlertId)) return false;
                        vzmdRegions[mStrAlertId] = Region;
                        return true;
                    case enumDbOperation.Update:
                        if (!vzmdRegions.ContainsKey(mStrAlertId)) return false;
                        vzmdRegions[mStrAlertId] = Region;
                        return true;
                    case enumDbOperation.Delete:
                        return vzmdRegions.Remove(mStrAlertId);
                    default:
                        vzmdRegions.Clear();
                        return true;
                }
            }
        }

        /// <summary>Stores the acknowledge time of a DeviceAlert on its event row.</summary>
        public void updateAlertAckInfo(object CurrentAlert)
        {
            DeviceAlert alert = (DeviceAlert)CurrentAlert;
            lock (sync)
            {
                DataRow row = findEvent(alert.sDbAlertId);
                if (row != null) row["event_ack_time"] = alert.bAcknowledged ? (object)alert.dtAckTime : DBNull.Value;
            }
        }

        private IEnumerable<DataRow> query(VZEventQuery q)
        {
            var rows = events.Rows.Cast<DataRow>().Where(r => (q.NvrIP == null || (string)r["zerver_ip"] == q.NvrIP)
                && (DateTime)r["event_time"] >= q.startDateTime && (DateTime)r["event_time"] <= q.endDateTime
                && (q.camIndexList == null || q.camIndexList.Count == 0 || q.camIndexList.Contains((int)r["cam_index"]))
                && (q.eventCategoryList == null || q.eventCategoryList.Count == 0
                    || q.eventCategoryList.Any(c => c.ToString() == r["event_category"] as string)));
            return sortByTime(rows, q.sortAsc);
        }

        private static IEnumerable<DataRow> sortByTime(IEnumerable<DataRow> rows, bool ascending)
        {
            return ascending ? rows.OrderBy(r => (DateTime)r["event_time"]) : rows.OrderByDescending(r => (DateTime)r["event_time"]);
        }

        private DataRow findEvent(string eventId)
        {
            return events.Rows.Cast<DataRow>().FirstOrDefault(r => (string)r["event_id"] == eventId);
        }
        #endregion

        #region zervers
        public List<string> getZerverList()
        {
            lock (sync) return new List<string>(zervers);
        }

        public bool EditZerverList(enumDbOperation Operation, List<string> lstZervers)
        {
            lock (sync)
            {
                if (Operation == enumDbOperation.DeleteAll)
                {
                    zervers.Clear();
                    return true;
                }
                foreach (string zerver in lstZervers)
                {
                    if (Operation == enumDbOperation.Delete) zervers.Remove(zerver);
                    else if (!zervers.Contains(zerver)) zervers.Add(zerver);
                }
                return true;
            }
        }
        #endregion

        #region device associations and access cards
        public DeviceAssocInfo getDeviceAssocInfo(string targetDeviceId)
        {
            DeviceAssocInfo assocInfo;
            lock (sync) return deviceAssocs.TryGetValue(targetDeviceId, out assocInfo) ? assocInfo : null;
        }

        /// <summary>Stores the association under its target device, replacing an earlier one.</summary>
        public bool insertDeviceAssoc(DeviceAssocInfo assocInfo)
        {
            if (assocInfo.targetDevice == null || string.IsNullOrEmpty(assocInfo.targetDevice.DeviceId)) return false;
            lock (sync) deviceAssocs[assocInfo.targetDevice.DeviceId] = assocInfo;
            return true;
        }

        public void deleteDeviceAssoc(DeviceAssocInfo assocInfo)
        {
            lock (sync) deviceAssocs.Remove(assocInfo.targetDevice.DeviceId);
        }

        /// <summary>Runs the association look-up; the contract hands no result back.</summary>
        public void executeStoredProcGetDeviceAssoc(string targetDeviceId)
        {
            getDeviceAssocInfo(targetDeviceId);
        }

        public DataTable getAccessCardDetails(string cardId)
        {
            lock (sync) return select(accessCards, r => (string)r["card_id"] == cardId);
        }
        #endregion

        #region user actions
        public bool insertUserActions(string appName, string userName, string userAction, int actionType, DateTime actionTime, string workstation_ip)
        {
            lock (sync) userActions.Rows.Add(appName, userName, userAction, actionType, actionTime, workstation_ip);
            return true;
        }

        public DataTable getAllUserApplicationActions()
        {
            lock (sync) return select(userActions, r => true);
        }

        public DataTable getUserApplicationActionsForTime(DateTime dtStartDateTime, DateTime dtEndDateTime)
        {
            return getUserApplicationActionsForQueryParams(dtStartDateTime, dtEndDateTime, null, null, null, null);
        }

        /// <summary>Actions in the time span; an empty or null value matches every row.</summary>
        public DataTable getUserApplicationActionsForQueryParams(DateTime ipDtStartDateTime, DateTime ipDtEndDateTime, string ipAppName, string ipUserName, string ipUserAction, string ipWorkstationIP)
        {
            Func<DataRow, string, string, bool> fits = (r, column, value) => string.IsNullOrEmpty(value) || (string)r[column] == value;
            lock (sync)
                return select(userActions, r => (DateTime)r["action_time"] >= ipDtStartDateTime && (DateTime)r["action_time"] <= ipDtEndDateTime
                    && fits(r, "app_name", ipAppName) && fits(r, "user_name", ipUserName)
                    && fits(r, "user_action", ipUserAction) && fits(r, "workstation_ip", ipWorkstationIP));
        }

        public List<string> getDistinctApplicatioNamesFromUserAppActions() { return distinct("app_name"); }
        public List<string> getDistinctUserNamesFromUserAppActions() { return distinct("user_name"); }
        public List<string> getDistinctUserActionsFromUserAppActions() { return distinct("user_action"); }
        public List<string> getDistinctWorkstationIPsFromUserAppActions() { return distinct("workstation_ip"); }

        private List<string> distinct(string column)
        {
            lock (sync) return userActions.Rows.Cast<DataRow>().Select(r => (string)r[column]).Distinct().OrderBy(v => v).ToList();
        }

        private static DataTable select(DataTable table, Func<DataRow, bool> predicate)
        {
            DataTable result = table.Clone();
            foreach (DataRow row in table.Rows.Cast<DataRow>().Where(predicate)) result.ImportRow(row);
            return result;
        }
        #endregion

        #region maintenance
        /// <summary>Deletes the events, their motion entries and the user actions dated before dtDelBefore.</summary>
        public bool runDBMaintOperation(DateTime dtDelBefore)
        {
            lock (sync)
            {
                foreach (DataRow row in events.Rows.Cast<DataRow>().Where(r => (DateTime)r["event_time"] < dtDelBefore).ToList())
                {
                    vzmdRegions.Remove((string)row["event_id"]);
                    events.Rows.Remove(row);
                }
                foreach (DataRow row in userActions.Rows.Cast<DataRow>().Where(r => (DateTime)r["action_time"] < dtDelBefore).ToList())
                    userActions.Rows.Remove(row);
                return true;
            }
        }

        /// <summary>The tables live in this process, so they are reachable whenever this call arrives.</summary>
        public bool TestDbConnection()
        {
            return true;
        }

        public Version getAssemblyVersion()
        {
            return typeof(IDatabaseManager).Assembly.GetName().Version;
        }
        #endregion
    }
}
