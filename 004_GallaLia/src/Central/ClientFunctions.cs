/*
 * Sends HTTP requests to a central service to fetch, sync, create, update and disable DBS records,
 * scan info and satellite info. Each method builds a request from the caller's NetworkInfo with
 * Helpers.CreateWebRequest, passing true as the last argument every time. Some methods then write
 * a body. Each reads a typed result back through Helpers. The class keeps no state, so the calls
 * need no particular order. Where a synchronous twin exists, it builds the same request as its
 * async counterpart but blocks on the result.
 */
using SelvoNia;
using static SelvoNia.Structures;
using System;
using System.Collections.Generic;
using System.Net;
using System.Threading.Tasks;

namespace GallaLia.Central
{
    public sealed class ClientFunctions
    {
		public async static Task<DBSRecord> GetDbsRecordAsync(NetworkInfo networkInfo, string id)
		{
			// The id is appended to the path as given, with no escaping here, so it must already
			// be valid path text.
			HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "InVentryCentral/GetDbsRecord/" + id, true);
			return await Helpers.GetResultAsync<DBSRecord>(request);
		}

		public static DBSRecord GetDbsRecord(NetworkInfo networkInfo, string id)
		{
			HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "InVentryCentral/GetDbsRecord/" + id, true);
			return Helpers.GetResult<DBSRecord>(request);
		}

		public async static Task<List<DBSExtendedRecord>> CollectLocalDBSRecordsAsync(NetworkInfo networkInfo, bool includeStaff, bool includeNonStaff, DateTime lastSyncDate)
        {
            // The date becomes fixed-pattern text running from year down to seconds, and is then
            // HTML-encoded before going into the path.
            string cleanDate = WebUtility.HtmlEncode(lastSyncDate.ToString("yyyy-MM-dd HH:mm:ss"));
            // string.Format renders booleans as True or False, so includeStaff true and
            // includeNonStaff false give a path ending True/False/ followed by the date text.
            var url = string.Format("InVentryCentral/CollectLocalDBSRecords/{0}/{1}/{2}", includeStaff, includeNonStaff, cleanDate);

            var request = Helpers.CreateWebRequest(networkInfo, "GET", url, true);
            return await Helpers.GetResultAsync<List<DBSExtendedRecord>>(request);
        }

        public async static Task<List<Guid>> CollectLocalDbsIdsAsync(
            NetworkInfo networkInfo,
            bool? enabled = null,
            bool? syncToAll = null,
            bool? syncToCentral = null,
            bool? createdLocally = null,
            bool? isStaff = null)
        {
            // Every filter is added even when null, keyed by its parameter name.
            // Helpers.QueryBuilder turns the dictionary into query text, including whatever it
            // does with nulls, and its result is appended straight to the path.
            var args = new Dictionary<string, object>();
            args.Add("enabled", enabled);
            args.Add("syncToAll", syncToAll);
            args.Add("syncToCentral", syncToCentral);
            args.Add("createdLocally", createdLocally);
            args.Add("isStaff", isStaff);

            var url = "InVentryCentral/CollectLocalDbsIds" + Helpers.QueryBuilder(args);

            var request = Helpers.CreateWebRequest(networkInfo, "GET", url, true);
            return await Helpers.GetResultAsync<List<Guid>>(request);
        }

        /// <summary>
        /// Sends the IDs as the PUT body and returns the int read from the response; despite the
        /// name, this method is asynchronous.
        /// </summary>
        public async static Task<int> DisableLocalRecordsByIds(NetworkInfo networkInfo, IEnumerable<Guid> recordIds)
        {
            var request = Helpers.CreateWebRequest(networkInfo, "PUT", "InVentryCentral/DisableLocalRecordsByIds", true);
            // The read uses the request the write hands back, not the original reference.
            request = await Helpers.WriteToWebRequestAsync(request, recordIds);
            return await Helpers.GetResultAsync<int>(request);
        }
        
        public async static Task<List<ScanInfo>> CollectLocalScaninfoAsync(
            NetworkInfo networkInfo,
            bool? recordEnabled = null,
            bool? recordSyncToCentral = null,
            bool? recordCreatedLocally = null,
            bool? recordIsStaff = null,
            DateTime? scancodeCreatedFrom = null)
        {
            var args = new Dictionary<string, object>();
            args.Add("recordEnabled", recordEnabled);
            args.Add("recordSyncToCentral", recordSyncToCentral);
            args.Add("recordCreatedLocally", recordCreatedLocally);
            args.Add("recordIsStaff", recordIsStaff);
            // Only the date filter is left out when unset; the four record filters go in even when
            // null.
            if (scancodeCreatedFrom != null)
            {
                // The nullable is cast to DateTime only inside this check, where it has a value.
                // It is formatted and encoded the same way as the other date parameters.
                args.Add("scancodeCreatedFrom", WebUtility.HtmlEncode(((DateTime)scancodeCreatedFrom).ToString("yyyy-MM-dd HH:mm:ss")));
            }

            var url = "InVentryCentral/CollectLocalScaninfo" + Helpers.QueryBuilder(args);

            var request = Helpers.CreateWebRequest(networkInfo, "GET", url, true);
            return await Helpers.GetResultAsync<List<ScanInfo>>(request);
        }

        public async static Task<SatelliteInfo> CollectLocalSatelliteInfoAsync(NetworkInfo networkInfo)
        {
            var request = Helpers.CreateWebRequest(networkInfo, "GET", "InVentryCentral/CollectLocalSatelliteInfo", true);
            return await Helpers.GetResultAsync<SatelliteInfo>(request);
        }

		/// <summary>
		/// Blocking twin of CollectLocalSatelliteInfoAsync, with the same method, path and last
		/// argument.
		/// </summary>
		public static SatelliteInfo CollectLocalSatelliteInfo(NetworkInfo networkInfo)
		{
			HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "InVentryCentral/CollectLocalSatelliteInfo", true);
			return Helpers.GetResult<SatelliteInfo>(request);
		}

		public async static Task<int> SyncLocalSatelliteInfoAsync(NetworkInfo networkInfo, IEnumerable<SatelliteInfo> satellites)
        {
            var request = Helpers.CreateWebRequest(networkInfo, "PUT", "InVentryCentral/SyncLocalSatelliteInfo", true);
            request = await Helpers.WriteToWebRequestAsync(request, satellites);
            return await Helpers.GetResultAsync<int>(request);
        }

        public async static Task<bool> CreateLocalSatelliteInfoAsync(NetworkInfo networkInfo, string name)
        {
            var request = Helpers.CreateWebRequest(networkInfo, "PUT", "InVentryCentral/CreateLocalSatelliteInfo", true);
            // The body is the bare name string, and the bool result comes from the response.
            request = await Helpers.WriteToWebRequestAsync(request, name);
            return await Helpers.GetResultAsync<bool>(request);
        }

		public async static Task<bool> UpdateLocalSatelliteInfoAsync(NetworkInfo networkInfo, SatelliteInfo satellite)
		{
			// Uses POST, whereas the other writes in this class use PUT.
			HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "POST", "InVentryCentral/UpdateLocalSatelliteInfo", true);
			request = await Helpers.WriteToWebRequestAsync(request, satellite);
			return await Helpers.GetResultAsync<bool>(request);
		}
    }
}
