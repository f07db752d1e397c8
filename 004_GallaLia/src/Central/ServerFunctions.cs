/*
 * Sends HTTP requests to a central service to check status and licence expiry, and to push and
 * pull DBS events, DBS records, record IDs, scan info and satellite info. Each method builds a
 * request from NetworkInfo through Helpers, writes any body with the write helper and reads a
 * typed result. The results are bools, ints, a date or lists. Several pull calls put a last-sync
 * date and a satellite Guid to exclude into the path. Sync and async twins build the same request,
 * and the class holds no state beyond one constant.
 */
using SelvoNia;
using static SelvoNia.Structures;
using System;
using System.Collections.Generic;
using System.Net;
using System.Threading.Tasks;

namespace GallaLia.Central
{
	public sealed class ServerFunctions
	{
		/// <summary>
		/// Passed as the last request-building argument in every method here except
		/// LicenceExpirationAsync, which passes true literally. Because it is const, its value is
		/// fixed at compile time.
		/// </summary>
		const bool _acceptAllCerts = false;

		public async static Task<bool> StatusAsync(NetworkInfo networkInfo)
		{
			// The only call built with CreateWebRequestNoAuth; every other method uses
			// CreateWebRequest.
			HttpWebRequest request = Helpers.CreateWebRequestNoAuth(networkInfo, "GET", "InVentryCentral/Status", _acceptAllCerts);
			return await Helpers.GetResultAsync<bool>(request);
		}

		public async static Task<DateTime> LicenceExpirationAsync(NetworkInfo networkInfo)
		{
			HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "InVentryCentral/LicenceExpiration", true);
			return await Helpers.GetResultAsync<DateTime>(request);
		}

		/// <summary>
		/// Blocking twin of SyncDBSEventsAsync. The result is read from the request the write
		/// helper returns.
		/// </summary>
		public static bool SyncDBSEvents(NetworkInfo networkInfo, IEnumerable<DBSEvent> events)
		{
			HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "PUT", "InVentryCentral/SyncDBSEvents", _acceptAllCerts);
			request = Helpers.WriteToWebRequest(request, events);
			return Helpers.GetResult<bool>(request);
		}

		public async static Task<bool> SyncDBSEventsAsync(NetworkInfo networkInfo, IEnumerable<DBSEvent> events)
		{
			HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "PUT", "InVentryCentral/SyncDBSEvents", _acceptAllCerts);
			request = await Helpers.WriteToWebRequestAsync(request, events);
			return await Helpers.GetResultAsync<bool>(request);
		}

		 public static List<DBSEvent> CollectDBSEvents(NetworkInfo networkInfo, DateTime lastSyncDate, Guid satelliteToExclude)
		{
			// The date text follows year-month-day hour:minute:second and is HTML-encoded. The
			// Guid uses its default hyphenated 36-character form, so the path ends with the date,
			// a slash, then the Guid.
			string cleanDate = WebUtility.HtmlEncode(lastSyncDate.ToString("yyyy-MM-dd HH:mm:ss"));
			var url = string.Format("InVentryCentral/CollectDBSEvents/{0}/{1}", cleanDate, satelliteToExclude.ToString());
			var request = Helpers.CreateWebRequest(networkInfo, "GET", url, _acceptAllCerts);
			return Helpers.GetResult<List<DBSEvent>>(request);
		}

		public async static Task<List<DBSEvent>> CollectDBSEventsAsync(NetworkInfo networkInfo, DateTime lastSyncDate, Guid satelliteToExclude)
		{
			string cleanDate = WebUtility.HtmlEncode(lastSyncDate.ToString("yyyy-MM-dd HH:mm:ss"));
			var url = string.Format("InVentryCentral/CollectDBSEvents/{0}/{1}", cleanDate, satelliteToExclude.ToString());
			var request = Helpers.CreateWebRequest(networkInfo, "GET", url, _acceptAllCerts);
			return await Helpers.GetResultAsync<List<DBSEvent>>(request);
		}

		/// <summary>
		/// PUT with the satellite in the path and a body of string-to-date pairs. It returns
		/// whatever events the response holds.
		/// </summary>
		public async static Task<IEnumerable<DBSEvent>> CollectSignInEventsAsync(NetworkInfo networkInfo, Guid satelliteId, IEnumerable<KeyValuePair<string, DateTime>> dbsIdActivityDate)
		{
			var url = string.Format("InVentryCentral/CollectSignInEvents/{0}", satelliteId.ToString());
			var request = Helpers.CreateWebRequest(networkInfo, "PUT", url, _acceptAllCerts);
			request = await Helpers.WriteToWebRequestAsync(request, dbsIdActivityDate);

			return await Helpers.GetResultAsync<IEnumerable<DBSEvent>>(request);
		}

		public static bool SyncDBSRecords(NetworkInfo networkInfo, IEnumerable<DBSExtendedRecord> ExtendedRecords)
		{
			HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "PUT", "InVentryCentral/SyncDBSRecords", _acceptAllCerts);
			request = Helpers.WriteToWebRequest(request, ExtendedRecords);
			return Helpers.GetResult<bool>(request);
		}

		public async static Task<bool> SyncDBSRecordsAsync(NetworkInfo networkInfo, IEnumerable<DBSExtendedRecord> ExtendedRecords)
		{
			HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "PUT", "InVentryCentral/SyncDBSRecords", _acceptAllCerts);
			request = await Helpers.WriteToWebRequestAsync(request, ExtendedRecords);
			return await Helpers.GetResultAsync<bool>(request);
		}

		/// <summary>
		/// Same date-then-Guid path order as CollectDBSEvents, but it yields extended records.
		/// </summary>
		public async static Task<List<DBSExtendedRecord>> CollectDBSRecordsAsync(NetworkInfo networkInfo, DateTime lastSyncDate, Guid satelliteToExclude)
		{
			string cleanDate = WebUtility.HtmlEncode(lastSyncDate.ToString("yyyy-MM-dd HH:mm:ss"));
			var url = string.Format("InVentryCentral/CollectDBSRecords/{0}/{1}", cleanDate, satelliteToExclude.ToString());
			var request = Helpers.CreateWebRequest(networkInfo, "GET", url, _acceptAllCerts);
			return await Helpers.GetResultAsync<List<DBSExtendedRecord>>(request);
		}

		public async static Task<List<DBSExtendedRecord>> CollectDbsRecordsForIdsAsync(NetworkInfo networkInfo, Guid satelliteIdToExclude, DateTime lastSyncDate, IEnumerable<Guid> recordIds)
		{
			string cleanDate = WebUtility.HtmlEncode(lastSyncDate.ToString("yyyy-MM-dd HH:mm:ss"));
			// The order here is Guid first, then date, the reverse of the other collect paths. The
			// ID list travels as a POST body rather than in the path.
			var url = string.Format("InVentryCentral/CollectDbsRecordsForIds/{0}/{1}", satelliteIdToExclude, cleanDate);

			var request = Helpers.CreateWebRequest(networkInfo, "POST", url, _acceptAllCerts);
			request = await Helpers.WriteToWebRequestAsync(request, recordIds);

			return await Helpers.GetResultAsync<List<DBSExtendedRecord>>(request);
		}

		public async static Task<List<Guid>> CollectDBSRecordIdsAsync(NetworkInfo networkInfo, Guid satelliteId)
		{
			// The path segment is spelled CollectDBSRecordIDs, which differs in case from the
			// method name.
			var url = string.Format("InVentryCentral/CollectDBSRecordIDs/{0}", satelliteId.ToString());
			var request = Helpers.CreateWebRequest(networkInfo, "GET", url, _acceptAllCerts);
			return await Helpers.GetResultAsync<List<Guid>>(request);
		}

		public async static Task<int> SyncDisabledRecordIdsAsync(NetworkInfo networkInfo, Guid satelliteId, IEnumerable<Guid> dbsIds)
        {
            // The satellite Guid is concatenated onto the path, and the disabled IDs go as the PUT
            // body. The int comes from the response.
            string url = "InVentryCentral/SyncDisabledRecordIDs/" + satelliteId.ToString();
			HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "PUT", url, _acceptAllCerts);
			request = await Helpers.WriteToWebRequestAsync(request, dbsIds);
			return await Helpers.GetResultAsync<int>(request);
		}

        public async static Task<List<Guid>> CollectRecordsToDisableLocallyAsync(NetworkInfo networkInfo, Guid satelliteId, IEnumerable<Guid> dbsIds)
		{
			// POSTs the caller's IDs with the satellite in the path and returns the Guid list that
			// the response holds.
			var url = string.Format("InVentryCentral/CollectRecordsToDisableLocally/{0}", satelliteId);
			var request = Helpers.CreateWebRequest(networkInfo, "POST", url, _acceptAllCerts);
			request = await Helpers.WriteToWebRequestAsync(request, dbsIds);
			return await Helpers.GetResultAsync<List<Guid>>(request);
		}

		public async static Task<bool> SyncScancodesAsync(NetworkInfo networkInfo, IEnumerable<ScanInfo> scancards)
		{
			// The path ends in SyncScaninfo, not the method's own name.
			HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "PUT", "InVentryCentral/SyncScaninfo", _acceptAllCerts);
			request = await Helpers.WriteToWebRequestAsync(request, scancards);
			return await Helpers.GetResultAsync<bool>(request);
		}

		public async static Task<List<ScanInfo>> CollectAllScaninfoAsync(NetworkInfo networkInfo)
		{
			HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "InVentryCentral/CollectAllScaninfo", _acceptAllCerts);
			return await Helpers.GetResultAsync<List<ScanInfo>>(request);
		}

		public async static Task<bool> DeleteScaninfoAsync(NetworkInfo networkInfo, Guid satelliteId, IEnumerable<string> scaninfoIds)
        {
            // A DELETE that carries a body of string IDs, with the satellite Guid in the path.
            var url = string.Format("InVentryCentral/DeleteScaninfo/{0}", satelliteId.ToString());
            var request = Helpers.CreateWebRequest(networkInfo, "DELETE", url, _acceptAllCerts);
            request = await Helpers.WriteToWebRequestAsync(request, scaninfoIds);

            return await Helpers.GetResultAsync<bool>(request);
        }

        public async static Task<bool> SyncSatelliteInfoAsync(NetworkInfo networkInfo, SatelliteInfo satelliteInfo)
        {
            // Pushes a single SatelliteInfo as a PUT body; CollectSatelliteInfoAsync reads the
            // list back.
            var request = Helpers.CreateWebRequest(networkInfo, "PUT", "InVentryCentral/SyncSatelliteInfo", _acceptAllCerts);
            request = await Helpers.WriteToWebRequestAsync(request, satelliteInfo);
            return await Helpers.GetResultAsync<bool>(request);
        }

        public async static Task<List<SatelliteInfo>> CollectSatelliteInfoAsync(NetworkInfo networkInfo)
        {
            var request = Helpers.CreateWebRequest(networkInfo, "GET", "InVentryCentral/CollectSatelliteInfo", _acceptAllCerts);
            return await Helpers.GetResultAsync<List<SatelliteInfo>>(request);
		}
	}
}
