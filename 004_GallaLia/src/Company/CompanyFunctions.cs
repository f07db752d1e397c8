/*
 * Sends HTTP requests that list, add and delete companies and fetch or add extended company data.
 * Each request is built by Helpers.CreateWebRequest with true as its last argument and read back
 * as a typed result. The calls are synchronous and share no state.
 */
using SelvoNia;
using System;
using System.Collections.Generic;
using System.Net;

namespace GallaLia.Company
{
	public static class CompanyFunctions
	{
		public static IEnumerable<SelvoNia.Company> GetCompanyList(NetworkInfo networkInfo, bool includeDisabled)
		{
			// includeDisabled becomes the last path segment through FormatWith.
			System.Net.HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "GetCompanyList/{0}".FormatWith(includeDisabled), true);
			return Helpers.GetResult<IEnumerable<SelvoNia.Company>>(request);
		}

		public static Dictionary<string, string> AddCompany(NetworkInfo networkInfo, SelvoNia.Company company)
		{
			HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "PUT", "AddCompany", true);
			// The company is written into the PUT body of this request object, which is then read.
			// The write's return value is not kept.
			Helpers.WriteToWebRequest(request, company);

			return Helpers.GetResult<Dictionary<string, string>>(request);
		}

		public static Dictionary<string, string> DeleteCompany(NetworkInfo networkInfo, Guid companyId)
		{
			// Nothing is written; the Guid in the path alone identifies the company to delete.
			HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "DELETE", "DeleteCompany/{0}".FormatWith(companyId), true);
			return Helpers.GetResult<Dictionary<string, string>>(request);
		}

		public static IEnumerable<ExtendedCompany> GetExtendedCompany(NetworkInfo networkInfo, string companyId)
		{
			// Here the ID is a string, unlike DeleteCompany's Guid.
			System.Net.HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "GetExtendedCompany/{0}".FormatWith(companyId), true);
			return Helpers.GetResult<IEnumerable<ExtendedCompany>>(request);
		}

		public static Dictionary<string, string> AddExtendedCompany(NetworkInfo networkInfo, ExtendedCompany extendedCompany)
		{
			HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "PUT", "AddExtendedCompany", true);
			Helpers.WriteToWebRequest(request, extendedCompany);

			return Helpers.GetResult<Dictionary<string, string>>(request);
		}
	}
}
