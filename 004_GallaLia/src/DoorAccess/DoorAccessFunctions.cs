/*
 * Maps door-access lookups and visitor-card changes onto web-service routes. Each method builds an
 * authenticated request with Helpers, puts its arguments into the URL path rather than a body,
 * sends it synchronously and deserializes the JSON reply. Failures surface as the raw WebException
 * from the response, because RunWebRequest is used here rather than GetResult.
 */
using GallaLia.DoorAccess;
using SelvoNia.DoorAccessControl;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Net;

namespace GallaLia.DoorAccess
{
    public static class DoorAccessFunctions
    {
        public static List<Door> GetDoors(NetworkInfo networkInfo)
        {
            var httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", "DoorAccess/GetDoors", true);
            return Helpers.RunWebRequest<List<Door>>(httpWebRequest);
        }

        private static List<Department> GetDepartments(NetworkInfo networkInfo)
        {
            var httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", "DoorAccess/GetDepartments", true);
            return Helpers.RunWebRequest<List<Department>>(httpWebRequest);
        }

        private static List<AccessLevel> GetAccessLevels(NetworkInfo networkInfo)
        {
            var httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", "DoorAccess/GetAccessLevels", true);
            return Helpers.RunWebRequest<List<AccessLevel>>(httpWebRequest);
        }

        private static List<User> GetVisitorsFromDoorProviderDB(NetworkInfo networkInfo)
        {
            var httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", "DoorAccess/GetVisitorsFromDoorProviderDB", true);
            return Helpers.RunWebRequest<List<User>>(httpWebRequest);
        }

        private static bool AssignVisitorCardToNorletraUser(NetworkInfo networkInfo, Guid NorletraUserId, NorletraUserType UserType,
            int AccessLevel, int DoorUserId, DateTime ExpiryDateTime)
        {
            // Formats with the invariant culture so the path is the same on every machine:
            // year-month-day, then 24-hour time with milliseconds. HtmlEncode leaves it unchanged,
            // since it holds only digits, dashes, a space, colons and a dot.
            var formattedExpiryDate = WebUtility.HtmlEncode(ExpiryDateTime.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture));
            // UserType is interpolated as its enum name when the value is defined, and the Guid in
            // its default hyphenated form.
            var httpWebRequest = Helpers.CreateWebRequest(networkInfo, "PUT", $"DoorAccess/AssignVisitorCardToNorletraUser/{NorletraUserId}/{UserType}/{AccessLevel}/{DoorUserId}/{formattedExpiryDate}", true);
            return Helpers.RunWebRequest<bool>(httpWebRequest);
        }

        private static bool UnassignVisitorCardFromNorletraUser(NetworkInfo networkInfo, Guid NorletraUserId,
            int DoorUserId)
        {
            var httpWebRequest = Helpers.CreateWebRequest(networkInfo, "PUT", $"DoorAccess/UnassignVisitorCardFromNorletraUser/{NorletraUserId}/{DoorUserId}", true);
            return Helpers.RunWebRequest<bool>(httpWebRequest);
        }
    }
}
