/*
 * Registers a core, and fetches one registered core by ID or all of them. Each call is a
 * synchronous Helpers request read back as RegisteredCore data.
 */
using System;
using System.Collections.Generic;
using System.Net;
using SelvoNia;

namespace GallaLia.Core
{
	public static class RegistrationFunctions
	{
		public static RegisteredCore Register(NetworkInfo networkInfo, string hardwareID, string name, string locationName)
		{
			// Name and location are escaped with Uri.EscapeDataString, so a name such as Main Hall
			// becomes Main%20Hall and a slash becomes %2F rather than a path separator. hardwareID
			// is not escaped here.
			HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "PUT", "RegisterCore/{0}/{1}/{2}".FormatWith(hardwareID, Uri.EscapeDataString(name), Uri.EscapeDataString(locationName)), true);
			return Helpers.GetResult<RegisteredCore>(request);
		}

		public static RegisteredCore GetRegisteredCoreByID(NetworkInfo networkInfo, Guid id)
		{
			HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "GetRegisteredCoreByID/{0}".FormatWith(id), true);
			return Helpers.GetResult<RegisteredCore>(request);
		}

		public static IList<RegisteredCore> GetAllRegisteredCores(NetworkInfo networkInfo)
		{
			HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "GetAllRegisteredCores", true);
			// Returns the deserialized List through the IList interface.
			return Helpers.GetResult<List<RegisteredCore>>(request);
		}
	}
}
