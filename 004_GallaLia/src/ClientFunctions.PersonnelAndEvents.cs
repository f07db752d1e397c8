/*
 * Wraps server calls for DBS records, checks, field mappings, visitors, prebooked events, groups,
 * files and licences as static methods, each making one HTTP round trip. Most methods follow the
 * same path. Helpers.CreateWebRequest builds a request from networkInfo, an HTTP verb and a route
 * whose extra segments carry IDs, day-only dates and "True"/"False" flags.
 * Helpers.WriteToWebRequest then adds a body when there is one, and Helpers.RunWebRequest sends
 * the request and deserializes the reply into the method's return type. The three async methods
 * use the async helpers instead, while ExpireScanCodes and GetLicences build the request
 * themselves and parse the JSON reply directly. These methods keep no state of their own, so
 * everything a call needs comes from its arguments.
 */
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Net;
using System.Security.Cryptography.X509Certificates;
using System.Net.Sockets;
using static SelvoNia.Structures;
using System.Net.Http;
using System.Threading.Tasks;
using System.Net.Http.Headers;
using FileInfo = SelvoNia.Structures.FileInfo;

namespace GallaLia
{
    public sealed partial class ClientFunctions
    {
        #region DBSCheck

        /// <summary>
        /// Posts a DBSChecks object as the body of the AddDBSCheck route and reads the reply as
        /// string pairs. The request returned by WriteToWebRequest is the one that gets run, so the
        /// reassignment must stay ahead of RunWebRequest.
        /// </summary>
        public static Dictionary<string, string> AddDBSCheck(NetworkInfo networkInfo, DBSChecks ExtendedRecord)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "POST", "AddDBSCheck", true);
            httpWebRequest = Helpers.WriteToWebRequest(httpWebRequest, ExtendedRecord);

            return Helpers.RunWebRequest<Dictionary<string, string>>(httpWebRequest);
        }

        #endregion

        #region CHECK

        /// <summary>
        /// Uses the same POST-with-body pattern as AddDBSCheck, sending one Check to AddCheck.
        /// </summary>
        public static Dictionary<string, string> AddCheck(NetworkInfo networkInfo, Check Check)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "POST", "AddCheck", true);
            httpWebRequest = Helpers.WriteToWebRequest(httpWebRequest, Check);

            return Helpers.RunWebRequest<Dictionary<string, string>>(httpWebRequest);
        }

        /// <summary>
        /// Sends a DELETE with the ID as the last path segment and no body, so CheckID "7" gives
        /// the route "DeleteCheck/7". A null or empty ID leaves the route ending in "DeleteCheck/"
        /// with no segment at all.
        /// </summary>
        public static Dictionary<string, string> DeleteCheck(NetworkInfo networkInfo, string CheckID)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "DELETE", "DeleteCheck/" + CheckID, true);

            return Helpers.RunWebRequest<Dictionary<string, string>>(httpWebRequest);
        }

        /// <summary>
        /// Takes no parameters beyond the connection, and the reply is deserialized straight into a
        /// list of Check.
        /// </summary>
        public static List<Check> ListChecks(NetworkInfo networkInfo)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", "ListChecks", true);

            return Helpers.RunWebRequest<List<Check>>(httpWebRequest);
        }

        #endregion

        #region AD FIELD MAPPING

        /// <summary>
        /// Removes a mapping keyed only by the AD field name, which is sent as the final path
        /// segment.
        /// </summary>
        public static Dictionary<string, string> DeleteADMapping(NetworkInfo networkInfo, string ADFieldName)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "DELETE", "DeleteADMapping/" + ADFieldName, true);

            return Helpers.RunWebRequest<Dictionary<string, string>>(httpWebRequest);
        }

        /// <summary>
        /// Both names travel in the path rather than in a body, in fixed order: AD field first,
        /// then DBS field. For example, "mail" and "Email" give "AddADMapping/mail/Email". Each
        /// value fills exactly one segment only if it contains no '/'.
        /// </summary>
        public static Dictionary<string, string> AddADMapping(NetworkInfo networkInfo, string ADFieldName, string DBSFieldName)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "POST", "AddADMapping/" + ADFieldName + "/" + DBSFieldName, true);

            return Helpers.RunWebRequest<Dictionary<string, string>>(httpWebRequest);
        }

        /// <summary>
        /// Returns every mapping in a single string-to-string dictionary, with no paging or filter
        /// in the route.
        /// </summary>
        public static Dictionary<string, string> ListADMappings(NetworkInfo networkInfo)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", "ListADMappings", true);

            return Helpers.RunWebRequest<Dictionary<string, string>>(httpWebRequest);
        }

        #endregion

        #region DBS RECORDS

        /// <summary>
        /// Posts a single DBSExtendedRecord; AddPersonnelRecords and AddDBSRecordsAsync send
        /// collections of the same type.
        /// </summary>
        public static Dictionary<string, string> AddDBSRecord(NetworkInfo networkInfo, DBSExtendedRecord ExtendedRecord)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "POST", "AddDBSRecord", true);
            httpWebRequest = Helpers.WriteToWebRequest(httpWebRequest, ExtendedRecord);

            return Helpers.RunWebRequest<Dictionary<string, string>>(httpWebRequest);
        }

        /// <summary>
        /// Unlike the other record calls, this one uses PUT on AddDBSRecords and reads the reply
        /// through GetResultAsync as a single bool, not a status dictionary. Callers therefore get
        /// only success or failure back, with no per-record detail.
        /// </summary>
        public static async Task<bool> AddDBSRecordsAsync(NetworkInfo networkInfo, IEnumerable<DBSExtendedRecord> records)
        {
            var httpWebRequest = Helpers.CreateWebRequest(networkInfo, "PUT", "AddDBSRecords", true);
            // The body must be fully written before the response is requested, and awaiting here
            // keeps that order.
            httpWebRequest = await Helpers.WriteToWebRequestAsync(httpWebRequest, records);
            return await Helpers.GetResultAsync<bool>(httpWebRequest);
        }

        /// <summary>
        /// Sends a whole list of DBSEvent in one POST body, while AddDBSEvent sends one event per
        /// call.
        /// </summary>
        public static Dictionary<string, string> FastAddDBSEvents(NetworkInfo networkInfo, List<DBSEvent> Events)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "POST", "FastAddDBSEvents", true);
            httpWebRequest = Helpers.WriteToWebRequest(httpWebRequest, Events);

            return Helpers.RunWebRequest<Dictionary<string, string>>(httpWebRequest);
        }

        /// <summary>
        /// Posts a list of DBSExtendedRecord to AddPersonnelRecords. AddPersonnelRecordsAsync uses
        /// the same route and verb, so the two are interchangeable apart from blocking.
        /// </summary>
        public static Dictionary<string, string> AddPersonnelRecords(NetworkInfo networkInfo, List<DBSExtendedRecord> ExtendedRecords)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "POST", "AddPersonnelRecords", true);
            httpWebRequest = Helpers.WriteToWebRequest(httpWebRequest, ExtendedRecords);

            return Helpers.RunWebRequest<Dictionary<string, string>>(httpWebRequest);
        }

        /// <summary>
        /// Async twin of AddPersonnelRecords with the same POST route and reply type. It accepts
        /// any IEnumerable and awaits both the body write and the response.
        /// </summary>
        public static async Task<Dictionary<string, string>> AddPersonnelRecordsAsync(NetworkInfo networkInfo, IEnumerable<DBSExtendedRecord> extendedRecords)
        {
            var httpWebRequest = Helpers.CreateWebRequest(networkInfo, "POST", "AddPersonnelRecords", true);
            httpWebRequest = await Helpers.WriteToWebRequestAsync(httpWebRequest, extendedRecords);
            return await Helpers.RunWebRequestAsync<Dictionary<string, string>>(httpWebRequest);
        }

        /// <summary>
        /// The record ID is the only path segment, and the reply is the usual status dictionary.
        /// </summary>
        public static Dictionary<string, string> DeleteDBSRecord(NetworkInfo networkInfo, string DBSID)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "DELETE", "DeleteDBSRecord/" + DBSID, true);

            return Helpers.RunWebRequest<Dictionary<string, string>>(httpWebRequest);
        }

        /// <summary>
        /// Fetches the photo as a Base64 string and turns it into an Image. An empty string decodes
        /// to zero bytes and yields null, so callers must handle a missing photo. A null string or
        /// malformed Base64 makes Convert.FromBase64String throw, and bytes that are not a valid
        /// image make Image.FromStream throw ArgumentException.
        /// </summary>
        public static Image GetDBSImage(NetworkInfo networkInfo, string DBSID)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", "GetDBSImage/" + DBSID, true);

            var imageBytes = Convert.FromBase64String(Helpers.RunWebRequest<string>(httpWebRequest));

            // Zero bytes is the no-image case, and it is caught here because Image.FromStream
            // would reject an empty stream.
            if (imageBytes.Length == 0)
            {
                return null;
            }
            else
            {
                // The stream must stay open for the lifetime of the image.
                return Image.FromStream(new MemoryStream(imageBytes, 0, imageBytes.Length), true);
            }
        }

        /// <summary>
        /// The record ID goes in the path and Pic is sent as the request body.
        /// </summary>
        public static Dictionary<string, string> ReplaceDBSImage(NetworkInfo networkInfo, string DBSID, string Pic)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "POST", "ReplaceDBSImage/" + DBSID, true);
            httpWebRequest = Helpers.WriteToWebRequest(httpWebRequest, Pic);

            return Helpers.RunWebRequest<Dictionary<string, string>>(httpWebRequest);
        }

        /// <summary>
        /// TakePhoto is written into the path by bool.ToString(), so DBSID "42" with true gives
        /// "ReplaceDBSImageCore/42/True". The picture itself is still sent in the body.
        /// </summary>
        public static Dictionary<string, string> ReplaceDBSImageCore(NetworkInfo networkInfo, string DBSID, string Pic, bool TakePhoto)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "POST", "ReplaceDBSImageCore/" + DBSID + "/" + TakePhoto.ToString(), true);
            httpWebRequest = Helpers.WriteToWebRequest(httpWebRequest, Pic);

            return Helpers.RunWebRequest<Dictionary<string, string>>(httpWebRequest);
        }

        /// <summary>
        /// Read-only status lookup for one record ID, returned as string pairs.
        /// </summary>
        public static Dictionary<string, string> CheckDBSEventStatus(NetworkInfo networkInfo, string DBSID)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", "CheckDBSEventStatus/" + DBSID, true);

            return Helpers.RunWebRequest<Dictionary<string, string>>(httpWebRequest);
        }

        /// <summary>
        /// Posts one DBSEvent to AddDBSEvent; FastAddDBSEvents is the list form.
        /// </summary>
        public static Dictionary<string, string> AddDBSEvent(NetworkInfo networkInfo, DBSEvent DBSEvent)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "POST", "AddDBSEvent", true);
            httpWebRequest = Helpers.WriteToWebRequest(httpWebRequest, DBSEvent);

            return Helpers.RunWebRequest<Dictionary<string, string>>(httpWebRequest);
        }

        /// <summary>
        /// Async form of AddDBSEvent with the same route, body and reply type.
        /// </summary>
        public static async Task<Dictionary<string, string>> AddDBSEventAsync(NetworkInfo networkInfo, DBSEvent DBSEvent)
        {
            var httpWebRequest = Helpers.CreateWebRequest(networkInfo, "POST", "AddDBSEvent", true);
            httpWebRequest = await Helpers.WriteToWebRequestAsync(httpWebRequest, DBSEvent);
            return await Helpers.RunWebRequestAsync<Dictionary<string, string>>(httpWebRequest);
        }

        /// <summary>
        /// Unlike the other signature calls, the signature itself travels in the URL path. It is
        /// passed through EscapePathSegment before being appended, while VisitorID is appended as
        /// given.
        /// </summary>
        public static Dictionary<string, string> AddVisitorSignature(NetworkInfo networkInfo, string VisitorID, string Signature)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "POST", "AddVisitorSignature/" + VisitorID + "/" + EscapePathSegment(Signature), true);

            return Helpers.RunWebRequest<Dictionary<string, string>>(httpWebRequest);
        }

        /// <summary>
        /// Deletes by visitor ID alone, with no body.
        /// </summary>
        public static Dictionary<string, string> DeleteVisitorSignature(NetworkInfo networkInfo, string VisitorID)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "DELETE", "DeleteVisitorSignature/" + VisitorID, true);

            return Helpers.RunWebRequest<Dictionary<string, string>>(httpWebRequest);
        }

        /// <summary>
        /// Differs from its neighbours in four ways: it takes a Guid, uses PUT, routes under a
        /// "Visitors/" prefix and calls the CreateWebRequest overload without the trailing true
        /// argument. The Guid is appended in its default hyphenated 36-character form.
        /// </summary>
        public static bool TurnOffVisitorQuickPickConsent(NetworkInfo networkInfo, Guid VisitorID)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "PUT", "Visitors/TurnOffVisitorQuickPickConsent/" + VisitorID);

            return Helpers.RunWebRequest<bool>(httpWebRequest);
        }

        /// <summary>
        /// Removes only the photo, addressed by visitor ID; other visitor data is handled by
        /// separate calls.
        /// </summary>
        public static Dictionary<string, string> DeleteVisitorPhoto(NetworkInfo networkInfo, string VisitorID)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "DELETE", "DeleteVisitorPhoto/" + VisitorID, true);

            return Helpers.RunWebRequest<Dictionary<string, string>>(httpWebRequest);
        }

        /// <summary>
        /// Single-visitor read that returns the signature reply as string pairs;
        /// GetVisitorSignatures returns typed objects for many IDs.
        /// </summary>
        public static Dictionary<string, string> GetVisitorSignature(NetworkInfo networkInfo, string VisitorId)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", "GetVisitorSignature/" + VisitorId, true);

            return Helpers.RunWebRequest<Dictionary<string, string>>(httpWebRequest);
        }

        /// <summary>
        /// Reads many signatures in one call by POSTing the ID list as the body, so the number of
        /// IDs is not limited by the route. The reply is a list of VisitorSignature.
        /// </summary>
        public static List<VisitorSignature> GetVisitorSignatures(NetworkInfo networkInfo, List<string> IDList)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "POST", "GetVisitorSignatures", true);
            httpWebRequest = Helpers.WriteToWebRequest(httpWebRequest, IDList);

            return Helpers.RunWebRequest<List<VisitorSignature>>(httpWebRequest);
        }

        /// <summary>
        /// Posts one FaceData object as the body.
        /// </summary>
        public static Dictionary<string, string> AddFaceData(NetworkInfo networkInfo, FaceData FaceData)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "POST", "AddFaceData", true);
            httpWebRequest = Helpers.WriteToWebRequest(httpWebRequest, FaceData);

            return Helpers.RunWebRequest<Dictionary<string, string>>(httpWebRequest);
        }

        /// <summary>
        /// The start date is reduced to its day part with the yyyy-MM-dd pattern, so any time of
        /// day is dropped. HtmlEncode leaves the digits and hyphens of that pattern unchanged.
        /// </summary>
        public static List<FaceData> GetAllFaceData(NetworkInfo networkInfo, DateTime startDate)
        {
            string sdate = System.Net.WebUtility.HtmlEncode(startDate.ToString("yyyy-MM-dd"));

            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", "GetAllFaceData/" + sdate, true);

            return Helpers.RunWebRequest<List<FaceData>>(httpWebRequest);
        }

        /// <summary>
        /// Posts a VisitorActivity entry for a prebooked visitor.
        /// </summary>
        public static Dictionary<string, string> AddPrebookedAction(NetworkInfo networkInfo, VisitorActivity Activity)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "POST", "AddPrebookedAction", true);
            httpWebRequest = Helpers.WriteToWebRequest(httpWebRequest, Activity);

            return Helpers.RunWebRequest<Dictionary<string, string>>(httpWebRequest);
        }

        /// <summary>
        /// Posts one BasicPreBookedDetails; AddEventVisitors sends a list of the same type.
        /// </summary>
        public static Dictionary<string, string> AddPrebookedVisitor(NetworkInfo networkInfo, BasicPreBookedDetails Prebook)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "POST", "AddPrebookedVisitor", true);
            httpWebRequest = Helpers.WriteToWebRequest(httpWebRequest, Prebook);

            return Helpers.RunWebRequest<Dictionary<string, string>>(httpWebRequest);
        }

        /// <summary>
        /// Deletes by prebook ID, which is the last path segment.
        /// </summary>
        public static Dictionary<string, string> DeletePrebookedVisitor(NetworkInfo networkInfo, string PreBookedID)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "DELETE", "DeletePrebookedVisitor/" + PreBookedID, true);

            return Helpers.RunWebRequest<Dictionary<string, string>>(httpWebRequest);
        }

        /// <summary>
        /// Posts the event definition as an EventDetails body.
        /// </summary>
        public static Dictionary<string, string> AddEvent(NetworkInfo networkInfo, EventDetails PBEvent)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "POST", "AddEvent", true);
            httpWebRequest = Helpers.WriteToWebRequest(httpWebRequest, PBEvent);

            return Helpers.RunWebRequest<Dictionary<string, string>>(httpWebRequest);
        }

        /// <summary>
        /// Adds several prebook entries in one POST, as the list counterpart of
        /// AddPrebookedVisitor.
        /// </summary>
        public static Dictionary<string, string> AddEventVisitors(NetworkInfo networkInfo, List<BasicPreBookedDetails> Prebooks)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "POST", "AddEventVisitors", true);
            httpWebRequest = Helpers.WriteToWebRequest(httpWebRequest, Prebooks);

            return Helpers.RunWebRequest<Dictionary<string, string>>(httpWebRequest);
        }

        /// <summary>
        /// Deletes by event ID with no body.
        /// </summary>
        public static Dictionary<string, string> DeleteEvent(NetworkInfo networkInfo, string EventID)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "DELETE", "DeleteEvent/" + EventID, true);

            return Helpers.RunWebRequest<Dictionary<string, string>>(httpWebRequest);
        }

        /// <summary>
        /// Posts an ExtendedPrebookDetails for someone attending without a prior booking.
        /// </summary>
        public static Dictionary<string, string> AddUnbookedAttendee(NetworkInfo networkInfo, ExtendedPrebookDetails EventDetails)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "POST", "AddUnbookedAttendee", true);
            httpWebRequest = Helpers.WriteToWebRequest(httpWebRequest, EventDetails);

            return Helpers.RunWebRequest<Dictionary<string, string>>(httpWebRequest);
        }

        /// <summary>
        /// Three trailing segments in fixed order: from-date, to-date, then the IncludeQuestions
        /// flag as "True" or "False". Both dates keep only their day part, so a range within one
        /// day uses the same value twice.
        /// </summary>
        public static List<EventDetails> GetEventsByDate(NetworkInfo networkInfo, DateTime FromDate, DateTime ToDate, bool IncludeQuestions)
        {
            string fdate = System.Net.WebUtility.HtmlEncode(FromDate.ToString("yyyy-MM-dd"));
            string tdate = System.Net.WebUtility.HtmlEncode(ToDate.ToString("yyyy-MM-dd"));

            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", "GetEventsByDate/" + fdate + "/" + tdate + "/" + IncludeQuestions.ToString(), true);

            return Helpers.RunWebRequest<List<EventDetails>>(httpWebRequest);
        }

        /// <summary>
        /// Returns the question list for one event.
        /// </summary>
        public static List<CustomQuestions> GetEventQuestions(NetworkInfo networkInfo, string EventID)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", "GetEventQuestions/" + EventID, true);

            return Helpers.RunWebRequest<List<CustomQuestions>>(httpWebRequest);
        }

        /// <summary>
        /// After the attendee ID come two flags in this order: IncludeActivity, then
        /// IncludeAnswers. For ID "9" with false and true the route is
        /// "GetEventAttendee/9/False/True".
        /// </summary>
        public static ExtendedPrebookDetails GetEventAttendee(NetworkInfo networkInfo, string AttendeeID, bool IncludeActivity, bool IncludeAnswers)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", "GetEventAttendee/" + AttendeeID + "/" + IncludeActivity.ToString() + "/" + IncludeAnswers.ToString(), true);

            return Helpers.RunWebRequest<ExtendedPrebookDetails>(httpWebRequest);
        }

        /// <summary>
        /// Posts one GroupMember; AddGroupMembers is the list form.
        /// </summary>
        public static Dictionary<string, string> AddGroupMember(NetworkInfo networkInfo, GroupMember Member)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "POST", "AddGroupMember", true);
            httpWebRequest = Helpers.WriteToWebRequest(httpWebRequest, Member);

            return Helpers.RunWebRequest<Dictionary<string, string>>(httpWebRequest);
        }

        /// <summary>
        /// Adds several members in a single POST body.
        /// </summary>
        public static Dictionary<string, string> AddGroupMembers(NetworkInfo networkInfo, List<GroupMember> Members)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "POST", "AddGroupMembers", true);
            httpWebRequest = Helpers.WriteToWebRequest(httpWebRequest, Members);

            return Helpers.RunWebRequest<Dictionary<string, string>>(httpWebRequest);
        }

        /// <summary>
        /// Posts the group definition as a GroupDetails body.
        /// </summary>
        public static Dictionary<string, string> AddGroup(NetworkInfo networkInfo, GroupDetails Group)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "POST", "AddGroup", true);
            httpWebRequest = Helpers.WriteToWebRequest(httpWebRequest, Group);

            return Helpers.RunWebRequest<Dictionary<string, string>>(httpWebRequest);
        }

        /// <summary>
        /// Lists members for one group ID taken from the path.
        /// </summary>
        public static List<GroupMember> GetGroupMembers(NetworkInfo networkInfo, string GroupID)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", "GetGroupMembers/" + GroupID, true);

            return Helpers.RunWebRequest<List<GroupMember>>(httpWebRequest);
        }

        /// <summary>
        /// Looks events up by group ID, while GetEventsByMember takes a member ID on a separate
        /// route.
        /// </summary>
        public static List<EventDetails> GetEventsByGroup(NetworkInfo networkInfo, string GroupID)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", "GetEventsByGroup/" + GroupID, true);

            return Helpers.RunWebRequest<List<EventDetails>>(httpWebRequest);
        }

        /// <summary>
        /// Looks events up by member ID and returns the same EventDetails list shape as
        /// GetEventsByGroup.
        /// </summary>
        public static List<EventDetails> GetEventsByMember(NetworkInfo networkInfo, string MemberID)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", "GetEventsByMember/" + MemberID, true);

            return Helpers.RunWebRequest<List<EventDetails>>(httpWebRequest);
        }

        /// <summary>
        /// Returns only the latest activity for one visitor, as string pairs.
        /// </summary>
        public static Dictionary<string, string> GetLastVisitorActivity(NetworkInfo networkInfo, string VisitorID)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", "GetLastVisitorActivity/" + VisitorID, true);

            return Helpers.RunWebRequest<Dictionary<string, string>>(httpWebRequest);
        }

        /// <summary>
        /// Six segments follow the route in fixed order: from-date, to-date, non-event flag, event
        /// flag, activity flag and answers flag. With only IncludeEventAttendees true, the tail
        /// after the two dates reads "False/True/False/False".
        /// </summary>
        public static List<ExtendedPrebookDetails> GetPrebookedVisitors(NetworkInfo networkInfo, DateTime FromDate, DateTime ToDate, Boolean IncludeNonEventAttendees, Boolean IncludeEventAttendees, Boolean IncludeActivity, Boolean IncludeAnswers)
        {
            string fdate = System.Net.WebUtility.HtmlEncode(FromDate.ToString("yyyy-MM-dd"));
            string tdate = System.Net.WebUtility.HtmlEncode(ToDate.ToString("yyyy-MM-dd"));

            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", "GetPrebookedVisitors/" + fdate + "/" + tdate + "/" + IncludeNonEventAttendees.ToString() + "/" + IncludeEventAttendees.ToString() + "/" + IncludeActivity.ToString() + "/" + IncludeAnswers.ToString(), true);

            return Helpers.RunWebRequest<List<ExtendedPrebookDetails>>(httpWebRequest);
        }

        /// <summary>
        /// Has the same six-segment tail and reply type as GetPrebookedVisitors but uses the
        /// GetPrebookedVisitorsImg route.
        /// </summary>
        public static List<ExtendedPrebookDetails> GetPrebookedVisitorsImg(NetworkInfo networkInfo, DateTime FromDate, DateTime ToDate, Boolean IncludeNonEventAttendees, Boolean IncludeEventAttendees, Boolean IncludeActivity, Boolean IncludeAnswers)
        {
            string fdate = System.Net.WebUtility.HtmlEncode(FromDate.ToString("yyyy-MM-dd"));
            string tdate = System.Net.WebUtility.HtmlEncode(ToDate.ToString("yyyy-MM-dd"));

            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", "GetPrebookedVisitorsImg/" + fdate + "/" + tdate + "/" + IncludeNonEventAttendees.ToString() + "/" + IncludeEventAttendees.ToString() + "/" + IncludeActivity.ToString() + "/" + IncludeAnswers.ToString(), true);

            return Helpers.RunWebRequest<List<ExtendedPrebookDetails>>(httpWebRequest);
        }

        /// <summary>
        /// The token goes in the path, and the reply is read as a bare bool.
        /// </summary>
        public static Boolean IsTokenValid(NetworkInfo networkInfo, String Token)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", "IsTokenValid/" + Token, true);

            return Helpers.RunWebRequest<bool>(httpWebRequest);
        }

        /// <summary>
        /// The reply is read as a bare int, the count for the given event ID.
        /// </summary>
        public static int CountEventAttendeesPresent(NetworkInfo networkInfo, string EventID)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", "CountEventAttendeesPresent/" + EventID, true);

            return Helpers.RunWebRequest<int>(httpWebRequest);
        }

        /// <summary>
        /// The event ID is followed by two flags in the order activity, then answers.
        /// </summary>
        public static List<ExtendedPrebookDetails> GetAttendees(NetworkInfo networkInfo, String EventID, bool IncludeActivity, bool IncludeAnswers)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", "GetAttendees/" + EventID + "/" + IncludeActivity.ToString() + "/" + IncludeAnswers.ToString(), true);

            return Helpers.RunWebRequest<List<ExtendedPrebookDetails>>(httpWebRequest);
        }

        /// <summary>
        /// Mixes both channels: the two flags go in the path, while the event IDs go in the POST
        /// body as a list. This lets one call cover any number of events.
        /// </summary>
        public static List<ExtendedPrebookDetails> GetEVentAttendeesByEventIDs(NetworkInfo networkInfo, List<string> EventIDs, bool IncludeActivity, bool IncludeAnswers)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "POST", "GetEVentAttendeesByEventIDs/" + IncludeActivity.ToString() + "/" + IncludeAnswers.ToString(), true);
            httpWebRequest = Helpers.WriteToWebRequest(httpWebRequest, EventIDs);

            return Helpers.RunWebRequest<List<ExtendedPrebookDetails>>(httpWebRequest);
        }

        /// <summary>
        /// Posts the full ExtendedPrebookDetails for the sign-in.
        /// </summary>
        public static Dictionary<string, string> SignInPrebookedFirstTime(NetworkInfo networkInfo, ExtendedPrebookDetails Prebooked)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "POST", "SignInPrebookedFirstTime", true);
            httpWebRequest = Helpers.WriteToWebRequest(httpWebRequest, Prebooked);

            return Helpers.RunWebRequest<Dictionary<string, string>>(httpWebRequest);
        }

        /// <summary>
        /// FileInfo here resolves to SelvoNia.Structures.FileInfo through the alias at the top, not
        /// to System.IO.FileInfo. The object is sent as the POST body.
        /// </summary>
        public static Dictionary<string, string> AddFile(NetworkInfo networkInfo, FileInfo FI)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "POST", "AddFile", true);
            httpWebRequest = Helpers.WriteToWebRequest(httpWebRequest, FI);

            return Helpers.RunWebRequest<Dictionary<string, string>>(httpWebRequest);
        }

        /// <summary>
        /// Deletes by file ID, which is the only path segment.
        /// </summary>
        public static Dictionary<string, string> DeleteFile(NetworkInfo networkInfo, string FileID)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "DELETE", "DeleteFile/" + FileID, true);

            return Helpers.RunWebRequest<Dictionary<string, string>>(httpWebRequest);
        }

        /// <summary>
        /// IncludeContect is appended as "True" or "False" after the UsedBy segment.
        /// </summary>
        public static List<FileInfo> ListFiles(NetworkInfo networkInfo, string UsedBy, bool IncludeContect)
        {
            // An empty UsedBy would produce an empty segment, as in "ListFiles//True", so the
            // literal "empty" is sent instead. Only the empty string is replaced; a null UsedBy
            // concatenates as nothing and still yields the double slash.
            if (UsedBy == "")
                UsedBy = "empty";

            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", "ListFiles/" + UsedBy + "/" + IncludeContect.ToString(), true);

            return Helpers.RunWebRequest<List<FileInfo>>(httpWebRequest);
        }

        /// <summary>
        /// Fetches one file by ID, and IncludeContect is again the trailing flag.
        /// </summary>
        public static FileInfo GetFile(NetworkInfo networkInfo, string FileID, bool IncludeContect)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", "GetFile/" + FileID + "/" + IncludeContect.ToString(), true);

            return Helpers.RunWebRequest<FileInfo>(httpWebRequest);
        }

        /// <summary>
        /// The reply is a bare bool for the given event ID.
        /// </summary>
        public static bool WasEventAttended(NetworkInfo networkInfo, string EventID)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", "WasEventAttended/" + EventID, true);

            return Helpers.RunWebRequest<bool>(httpWebRequest);
        }

        /// <summary>
        /// Both dates are cut to their day part as in GetEventsByDate and appended start first,
        /// then finish.
        /// </summary>
        public static ActivityStatus GetActivityStatus(NetworkInfo networkInfo, DateTime startDate, DateTime finishDate)
        {
            string sdate = System.Net.WebUtility.HtmlEncode(startDate.ToString("yyyy-MM-dd"));
            string fdate = System.Net.WebUtility.HtmlEncode(finishDate.ToString("yyyy-MM-dd"));

            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", "GetActivityStatus/" + sdate + "/" + fdate, true);

            return Helpers.RunWebRequest<ActivityStatus>(httpWebRequest);
        }

        /// <summary>
        /// Sends the ID as the single path segment and reads a bare bool back.
        /// </summary>
        public static bool isBadgeInUse(NetworkInfo networkInfo, string FileID)
        {
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", "isBadgeInUse/" + FileID, true);

            return Helpers.RunWebRequest<bool>(httpWebRequest);
        }

        #endregion
        /// <summary>
        /// Builds the request by hand instead of through Helpers.CreateWebRequest. The URL is
        /// baseUrl plus the route with no separator added, so baseUrl needs its trailing '/'. The
        /// user name, password, partner ID and security token from networkInfo go into custom
        /// headers alongside a JSON content type.
        /// </summary>
        public static Dictionary<string, string> ExpireScanCodes(NetworkInfo networkInfo)
        {
            var webRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "ExpireScanCodes");
            webRequest.ContentType = "application/json";
            webRequest.Method = "POST";

            webRequest.Headers.Add("Username",networkInfo.userName);
            webRequest.Headers.Add("Password", networkInfo.userPassword);
            webRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            webRequest.Headers.Add("SecurityToken", networkInfo.securityToken);

            // Proxy settings come from Helpers.ConfigureProxy for this networkInfo.
            webRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            // Method, headers and proxy must be set before GetRequestStream, because
            // HttpWebRequest rejects those changes once the request stream is open.
            using (var streamWriter = new StreamWriter(webRequest.GetRequestStream()))
            {
                // Closing the writer closes the request stream, which finishes an empty POST body
                // before GetResponse is called.
                streamWriter.Close();
                // A non-success HTTP status surfaces as a WebException thrown from GetResponse
                // rather than as a returned value.
                var response = (HttpWebResponse)webRequest.GetResponse();
                using (var streamReader = new StreamReader(response.GetResponseStream()))
                {
                    var statusText = streamReader.ReadToEnd();
                    // The whole reply body is read and parsed as a string dictionary, the same
                    // shape most other calls here return.
                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(statusText);
                }
            }
        }

        /// <summary>
        /// Uses the same hand-built POST as ExpireScanCodes, with the same four credential headers
        /// and the same proxy, but reads the reply as a list of Lic.
        /// </summary>
        public static List<Lic> GetLicences(NetworkInfo networkInfo)
        {
            var webRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetLicences");
            webRequest.ContentType = "application/json";
            webRequest.Method = "POST";

            webRequest.Headers.Add("Username", networkInfo.userName);
            webRequest.Headers.Add("Password", networkInfo.userPassword);
            webRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            webRequest.Headers.Add("SecurityToken", networkInfo.securityToken);

            webRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            // The request stream is opened here, but nothing is written to it.
            using (var streamWriter = new StreamWriter(webRequest.GetRequestStream()))
            {
                var response = (HttpWebResponse)webRequest.GetResponse();
                using (var training_lsvw_view = new StreamReader(response.GetResponseStream()))
                {
                    // ReadToEnd pulls in the whole JSON array before Newtonsoft parses it, and
                    // malformed JSON raises a JsonException-derived error.
                    var statusText = training_lsvw_view.ReadToEnd();
                    var results = JsonConvert.DeserializeObject<List<Lic>>(statusText);
                    return results;
                }
            }
        }
    }

}
