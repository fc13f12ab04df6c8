/*
 * Declares what a database manager offers its callers: a message broadcast with its event, alert
 * and event queries over time ranges or query objects, user-action audit records, device
 * associations, the zerver list and database maintenance. Only signatures are fixed here, and
 * results and failure handling are left to whichever class implements IDatabaseManager.
 */
using System;
using System.Collections.Generic;
using System.Data;
using LorlaTra.CamData;

namespace Mivibex.Lib
{
    /// <summary>
    /// Operation selector passed to EditZerverList and editVZMDEvents below.
    /// </summary>
    public enum enumDbOperation
    {
        Insert,
        Update,
        Delete,
        DeleteAll
    }

    public interface IDatabaseManager
    {
        void BroadCastMessage(string msg);
        /// <summary>
        /// Shares the MessageArrivedHandler delegate with IServerManager, so one handler method can
        /// subscribe to both events.
        /// </summary>
        event MessageArrivedHandler MessageArrived;

        
        List<DeviceAlert> getEventDetailsStoredProc(
            DateTime ldtStartTime, DateTime ldtEndTime, bool pbSortAsc, int camIndex, string strZerverIp);

        List<VZAlert> getEventsResultSortedList(VZEventQuery ipQuery);

        /// <summary>
        /// piGetCount is passed by ref, so the implementation can assign a value that the caller
        /// reads after the call.
        /// </summary>
        List<DeviceAlert> getVZMDDetails(VZEventQuery ipQuery, ref int piGetCount);

        LorlaTra.CamData.DeviceAssocInfo getDeviceAssocInfo(string targetDeviceId);
        void executeStoredProcGetDeviceAssoc(string targetDeviceId);
        DataTable getAllUserApplicationActions();
        DataTable getUserApplicationActionsForTime(DateTime dtStartDateTime, DateTime dtEndDateTime);
        DataTable getAccessCardDetails(string cardId);
        bool insertUserActions(string appName, string userName, string userAction, int actionType, DateTime actionTime, string workstation_ip);
        bool insertEventDetails(string event_id, short device_idx, string controller_ip, DateTime event_time, string event_category, string event_message);
        bool insertDeviceAssoc(LorlaTra.CamData.DeviceAssocInfo assocInfo);
        void deleteDeviceAssoc(LorlaTra.CamData.DeviceAssocInfo assocInfo);
        List<string> getDistinctApplicatioNamesFromUserAppActions();
        List<string> getDistinctUserNamesFromUserAppActions();
        List<string> getDistinctUserActionsFromUserAppActions();
        List<string> getDistinctWorkstationIPsFromUserAppActions();
        DataTable getUserApplicationActionsForQueryParams(DateTime ipDtStartDateTime, DateTime ipDtEndDateTime, string ipAppName, string ipUserName, string ipUserAction, string ipWorkstationIP);
        bool runDBMaintOperation(DateTime dtDelBefore);
        bool TestDbConnection();

        List<string> getZerverList();
        bool EditZerverList(enumDbOperation Operation, List<string> lstZervers);


        Version getAssemblyVersion();
        /// <summary>
        /// The alert arrives as Object, so this contract does not fix its type.
        /// </summary>
        void updateAlertAckInfo(Object CurrentAlert);
        bool editVZMDEvents(enumDbOperation pDbOperation, string mStrAlertId, string Region);


    }

}
