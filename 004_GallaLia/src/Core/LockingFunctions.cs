/*
 * Sends PATCH requests that lock, unlock, enable or disable cores and their pupils or personnel by
 * ID. Each public method passes the caller's IDs and a path matching its own name to one shared
 * helper. That helper writes the IDs as the body and reports success as a bool. No state is kept.
 */
using System;
using System.Collections.Generic;
using System.Net;

namespace GallaLia.Core
{
	public static class LockingFunctions
	{
		public static bool LockCoresByID(NetworkInfo networkInfo, IEnumerable<Guid> ids)
		{
			return RunGenericLockingWebRequest(networkInfo, ids, "LockCoresByID");
		}

		public static bool UnlockCoresByID(NetworkInfo networkInfo, IEnumerable<Guid> ids)
		{
			return RunGenericLockingWebRequest(networkInfo, ids, "UnlockCoresByID");
		}

		public static bool LockPupilsForCoresByID(NetworkInfo networkInfo, IEnumerable<Guid> ids)
		{
			return RunGenericLockingWebRequest(networkInfo, ids, "LockPupilsForCoresByID");
		}

		public static bool UnlockPupilsForCoresByID(NetworkInfo networkInfo, IEnumerable<Guid> ids)
		{
			return RunGenericLockingWebRequest(networkInfo, ids, "UnlockPupilsForCoresByID");
		}

		public static bool LockPersonnelForCoresByID(NetworkInfo networkInfo, IEnumerable<Guid> ids)
		{
			return RunGenericLockingWebRequest(networkInfo, ids, "LockPersonnelForCoresByID");
		}

		public static bool UnlockPersonnelForCoresByID(NetworkInfo networkInfo, IEnumerable<Guid> ids)
		{
			return RunGenericLockingWebRequest(networkInfo, ids, "UnlockPersonnelForCoresByID");
		}

		public static bool EnablePupilsForSingleUseForCoresByID(NetworkInfo networkInfo, IEnumerable<Guid> ids)
		{
			return RunGenericLockingWebRequest(networkInfo, ids, "EnablePupilsForSingleUseForCoresByID");
		}

		public static bool DisablePupilsForSingleUseForCoresByID(NetworkInfo networkInfo, IEnumerable<Guid> ids)
		{
			return RunGenericLockingWebRequest(networkInfo, ids, "DisablePupilsForSingleUseForCoresByID");
		}

		/// <summary>
		/// Success means exactly HTTP 200. Any other status returned by Helpers.RunWebRequest, such
		/// as 204 No Content or 201 Created, yields false. The body is the ID enumeration as given,
		/// so an empty list is still sent.
		/// </summary>
		private static bool RunGenericLockingWebRequest(NetworkInfo networkInfo, IEnumerable<Guid> ids, string endpoint)
		{
			HttpWebRequest lockCoresByIDRequest = Helpers.CreateWebRequest(networkInfo, "PATCH", endpoint, true);
			Helpers.WriteToWebRequest(lockCoresByIDRequest, ids);

			HttpStatusCode result = Helpers.RunWebRequest(lockCoresByIDRequest);
			return result == HttpStatusCode.OK;
		}
	}
}
