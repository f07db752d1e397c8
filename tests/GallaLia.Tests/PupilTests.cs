/*
 * Runs the pupil-side client calls against the backend reached through Net. Each test adds
 * records, reads them back through the get and list calls, changes or deletes them, and then
 * checks the result. The string that Ok returns is used as the new record's id in later calls, and
 * it is parsed with int.Parse wherever a call takes a number. Exact counts and Assert.Single only
 * hold if the backend has none of these record kinds when a test starts.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Xunit;
using static SelvoNia.Structures;

namespace GallaLia.Tests
{
    /// <summary>Pupils and what is recorded of them, clubs and questions, reports, the dashboard, rules, errors and
    /// translations.</summary>
    public class PupilTests : ApiTest
    {
        [Fact]
        public void PupilsAndPupilImages()
        {
            // Only this call's id is kept; the second pupil is added only so the enabled-only list
            // further down has two entries to count.
            string id = Ok(ClientFunctions.AddPupilRecord(Net, new PupilRecord { FirstName = "Alex", Surname = "Young", Form = "7A", RecordEnabled = true }));
            Ok(ClientFunctions.AddPupilRecord(Net, new PupilRecord { FirstName = "Bea", Surname = "Young", Form = "8B" }));

            Assert.Equal("7A", ClientFunctions.GetPupil(Net, id).Form);
            // The true argument asks for the list filtered by enabled pupils, and Bea was added
            // without RecordEnabled set. A count of 2 therefore shows that both pupils are
            // returned for true.
            Assert.Equal(2, ClientFunctions.GetPupilList(Net, true).Count);
            // A fresh copy is fetched and changed, so ChangePupil is sent the whole record and not
            // just the form.
            var alex = ClientFunctions.GetPupil(Net, id);
            alex.Form = "7B";
            Ok(ClientFunctions.ChangePupil(Net, alex));
            Assert.Equal("7B", ClientFunctions.GetPupil(Net, id).Form);

            // The image is passed and returned as the same base64 string, so this checks a
            // byte-for-byte round trip of the text.
            Ok(ClientFunctions.ReplacePupilImage(Net, id, "aW1hZ2U="));
            Assert.Equal("aW1hZ2U=", ClientFunctions.GetPupilImage(Net, id));
            Ok(ClientFunctions.DeletePupil(Net, id));
            // After deletion GetPupil returns null instead of throwing, and the image is not
            // checked again.
            Assert.Null(ClientFunctions.GetPupil(Net, id));
        }

        [Fact]
        public void PupilEvents()
        {
            // Only this event carries an EventDateTime. The Out event added next has none, yet it
            // still falls inside today's range in the query below.
            Ok(ClientFunctions.AddPupilEvent(Net, new PupilEvent { PupilID = "pupil-1", EventType = "In", EventDateTime = DateTime.Now }));
            // AddPupilEvents sends both events in one call, and they belong to different pupils so
            // the filter by pupil can be tested.
            Ok(ClientFunctions.AddPupilEvents(Net, new List<PupilEvent> { new PupilEvent { PupilID = "pupil-1", EventType = "Out" }, new PupilEvent { PupilID = "pupil-2", EventType = "In" } }));

            // The range runs from midnight today to midnight tomorrow and is filtered to pupil-1.
            // The expected In, Out order matches the order in which the events were added.
            var events = ClientFunctions.GetPupilEvents(Net, DateTime.Today, DateTime.Today.AddDays(1), "pupil-1", false);
            Assert.Equal(new[] { "In", "Out" }, events.Select(e => e.EventType));
            // Only pupil-2's own In event is considered, so pupil-1's later Out event does not
            // affect the answer.
            Assert.Equal("In", ClientFunctions.LastPupilGroupEvent(Net, "pupil-2").EventType);
        }

        [Fact]
        public void PupilGroupsDestinationsAndGroupTracking()
        {
            // The group id is kept as a string and reused after the group itself has been deleted.
            string group = Ok(ClientFunctions.AddPupilGroup(Net, new PupilGroup { GroupName = "Choir", Enabled = true }));
            Assert.Equal("Choir", Assert.Single(ClientFunctions.ListPupilGroups(Net, true)).GroupName);
            Ok(ClientFunctions.AddPupilToGroup(Net, "pupil-1", group));
            Assert.Equal("pupil-1", Assert.Single(ClientFunctions.ListPupilGroupMembers(Net, group)).PupilID);
            Assert.Equal("Choir", Assert.Single(ClientFunctions.ListPupilGroupsBelongedTo(Net, "pupil-1")).GroupName);
            // A pupil who was never added gives an empty list, not null.
            Assert.Empty(ClientFunctions.ListPupilGroupsBelongedTo(Net, "pupil-2"));
            Ok(ClientFunctions.DeletePupilFromGroup(Net, "pupil-1", group));
            Assert.Empty(ClientFunctions.ListPupilGroupMembers(Net, group));
            // Removing the membership clears both directions of the lookup, by group and by pupil.
            Assert.Empty(ClientFunctions.ListPupilGroupsBelongedTo(Net, "pupil-1"));
            Ok(ClientFunctions.DeletePupilGroup(Net, group));
            Assert.Empty(ClientFunctions.ListPupilGroups(Net, true));

            string museum = Ok(ClientFunctions.AddDestination(Net, new Destination { DestinationName = "Museum", Enabled = true }));
            Assert.Equal("Museum", Assert.Single(ClientFunctions.ListDestinations(Net, true)).DestinationName);
            // GroupID is the id of the group deleted above, and the activity is still stored and
            // then listed for today's range.
            Ok(ClientFunctions.AddGroupTrackingActivity(Net, new GroupTrackingActivity { GroupID = group, DestinationID = museum, DateOut = DateTime.Now }));
            Assert.Equal(museum, Assert.Single(ClientFunctions.ListGroupTrackingActivity(Net, DateTime.Today, DateTime.Today.AddDays(1), true)).DestinationID);
            // Only the destination list is checked after the delete, and the tracking activity
            // that refers to it is not read again.
            Ok(ClientFunctions.DeleteDestination(Net, museum));
            Assert.Empty(ClientFunctions.ListDestinations(Net, true));
        }

        [Fact]
        public void CustomQuestionsAnswersAndReasons()
        {
            // AddCustomQuestion yields a numeric id in string form, and GetCustomQuestion and
            // DeleteCustomQuestion take it as an int.
            int question = int.Parse(Ok(ClientFunctions.AddCustomQuestion(Net, new CustomQuestions { QuestionName = "Allergies", QuestionText = "Any allergies?" })));
            Ok(ClientFunctions.AddCustomQuestion(Net, new CustomQuestions { QuestionName = "Car", QuestionText = "Car registration?" }));

            Assert.Equal("Any allergies?", ClientFunctions.GetCustomQuestion(Net, question).QuestionText);
            // The two true flags are passed as they stand, and with them both questions are
            // returned.
            Assert.Equal(2, ClientFunctions.GetQuestions(Net, true, true).Count);
            // The answer and the reason are only checked for being accepted and are never read
            // back.
            Ok(ClientFunctions.AddAnswer(Net, new CustomAnswers { QuestionID = question, PersonID = "visitor-1", AnswerGiven = "None" }));
            Ok(ClientFunctions.AddReason(Net, new Reason { Discription = "Medical appointment", ReasonType = "Late" }));

            Ok(ClientFunctions.DeleteCustomQuestion(Net, question));
            // Deleting one question leaves the other, which is identified by its QuestionName.
            Assert.Equal("Car", Assert.Single(ClientFunctions.GetQuestions(Net, true, true)).QuestionName);
        }

        [Fact]
        public void ClubsRecurringClubsAndMembers()
        {
            // Both clubs start today, so the range from today to tomorrow contains both.
            string chess = Ok(ClientFunctions.addClub(Net, new Club { Name = "Chess", StartDt = DateTime.Today }));
            Ok(ClientFunctions.addClub(Net, new Club { Name = "Football", StartDt = DateTime.Today }));
            Assert.Equal(2, ClientFunctions.ListClubs(Net, DateTime.Today, DateTime.Today.AddDays(1), false).Count);

            Ok(ClientFunctions.AddClubMember(Net, new ClubMember { ClubID = chess, PupilID = "pupil-1" }));
            Ok(ClientFunctions.AddClubMember(Net, new ClubMember { ClubID = chess, PupilID = "pupil-2" }));
            Assert.Equal(2, ClientFunctions.ListClubMembers(Net, chess).Count);
            // A membership is identified by the club id together with the pupil id, and removing
            // one leaves the other pupil in the same club.
            Ok(ClientFunctions.DeleteClubMember(Net, chess, "pupil-1"));
            Assert.Equal("pupil-2", Assert.Single(ClientFunctions.ListClubMembers(Net, chess)).PupilID);
            // Once the club is deleted it drops out of the date-range list, while the other club
            // stays.
            Ok(ClientFunctions.DeleteClub(Net, chess));
            Assert.Equal("Football", Assert.Single(ClientFunctions.ListClubs(Net, DateTime.Today, DateTime.Today.AddDays(1), false)).Name);

            // Recurring clubs are kept and listed separately from dated clubs, with no date range.
            string weekly = Ok(ClientFunctions.AddRecurringClub(Net, new RecurringClub { Name = "Coding", Recurrence = "Weekly" }));
            Assert.Equal("Coding", Assert.Single(ClientFunctions.ListRecurringClubs(Net)).Name);
            Ok(ClientFunctions.DeleteRecurringClub(Net, weekly));
            Assert.Empty(ClientFunctions.ListRecurringClubs(Net));
        }

        [Fact]
        public void ClassMarksAttendanceAndExternalMarks()
        {
            // WriteClassMarkSessionMarks reports success as a bool, not through Ok.
            Assert.True(ClientFunctions.WriteClassMarkSessionMarks(Net, new List<ClassMarkSessionMark>
            {
                new ClassMarkSessionMark { PupilID = "pupil-1", Session = "AM", Mark = "/" },
                new ClassMarkSessionMark { PupilID = "pupil-2", Session = "AM", Mark = "L" },
            }));
            // Both marks are returned for the "7A" argument even though the marks themselves carry
            // no form, and they come back in the order they were written.
            Assert.Equal(new[] { "/", "L" }, ClientFunctions.GetClassMarkSessionMarks(Net, "7A").Select(m => m.Mark));
            // The whole attendance is a single record with mark N, which does not reflect the
            // session marks written just above.
            Assert.Equal(new[] { "N" }, ClientFunctions.GetEntireAttendance(Net).Select(a => a.Mark));

            // Only the first mark's id is kept, so that one mark can be deleted while the other is
            // left to count.
            int mark = int.Parse(Ok(ClientFunctions.AddExternalMark(Net, new ExternalMark { PupilID = "pupil-1", Mark = "B", MarkDate = DateTime.Today })));
            Ok(ClientFunctions.AddExternalMark(Net, new ExternalMark { PupilID = "pupil-2", Mark = "L", MarkDate = DateTime.Today }));
            Assert.Equal(2, ClientFunctions.GetExternalMarks(Net).Count);
            // Both marks are dated today, so the pupil id alone is what narrows the result to one
            // mark.
            Assert.Equal("B", Assert.Single(ClientFunctions.GetTodaysMarksForPupil(Net, "pupil-1")).Mark);
            Ok(ClientFunctions.DeleteExternalMark(Net, mark));
            Assert.Equal("L", Assert.Single(ClientFunctions.GetExternalMarks(Net)).Mark);
        }

        [Fact]
        public void ReportsScheduledReportsHistoryFavouritesAndXmlData()
        {
            // The report id is a string, and it is reused as ReportID for the schedule, the
            // history and the favourite.
            string report = Ok(ClientFunctions.AddReport(Net, new NorleTraReport { ReportName = "Late arrivals" }));
            Assert.Equal("Late arrivals", Assert.Single(ClientFunctions.GetAllReports(Net)).ReportName);

            // A scheduled report's id comes back as a string but is parsed to an int for
            // DeleteScheduledReport.
            string scheduled = Ok(ClientFunctions.AddScheduledReport(Net, new ScheduledReport { ReportID = report, Recurrence = "Daily" }));
            Assert.Equal("Daily", Assert.Single(ClientFunctions.GetScheduledReports(Net)).Recurrence);
            Ok(ClientFunctions.AddReportHistory(Net, new ReportHistory { ReportID = report, Status = "Sent" }));
            // This entry points at a different report id, so the lookup by report shows that
            // history is filtered by report.
            Ok(ClientFunctions.AddReportHistory(Net, new ReportHistory { ReportID = "other", Status = "Failed" }));
            Assert.Equal("Sent", Assert.Single(ClientFunctions.GetHistoryByReportId(Net, report)).Status);
            Ok(ClientFunctions.DeleteScheduledReport(Net, int.Parse(scheduled)));
            Assert.Empty(ClientFunctions.GetScheduledReports(Net));

            Ok(ClientFunctions.AddFavouriteReport(Net, report, "user-1"));
            // A user's favourites are a plain list of report ids.
            Assert.Equal(new[] { report }, ClientFunctions.ListFavouriteReports(Net, "user-1"));
            Ok(ClientFunctions.DeleteFavouriteReport(Net, "user-1", report));
            Assert.Empty(ClientFunctions.ListFavouriteReports(Net, "user-1"));

            // The reply is XML text, and an element named after the requested table is expected to
            // appear in it.
            Assert.Contains("<DBS>", ClientFunctions.GetXMLData(Net, new GetXMLDataObject { table = "DBS", cols = new List<string> { "FirstName" } }));
            Ok(ClientFunctions.DeleteReport(Net, report));
            // Deleting the report empties the report list. The schedule had already been removed,
            // and the history is not read again.
            Assert.Empty(ClientFunctions.GetAllReports(Net));
        }

        [Fact]
        public void WidgetsAndDashboardLayouts()
        {
            // The widget id is an int here, yet DeleteWidget takes it as a string.
            int widget = int.Parse(Ok(ClientFunctions.AddWidget(Net, new Widget { WidgetName = "Visitors on site" })));
            Assert.Equal("Visitors on site", Assert.Single(ClientFunctions.GetAllWidgets(Net)).WidgetName);
            // WidgetInUse is true while the widget exists and false once it has been deleted.
            Assert.True(ClientFunctions.WidgetInUse(Net, widget));
            Ok(ClientFunctions.DeleteWidget(Net, widget.ToString()));
            Assert.Empty(ClientFunctions.GetAllWidgets(Net));
            Assert.False(ClientFunctions.WidgetInUse(Net, widget));

            // Layouts are keyed by UserID, and the get and delete calls below look them up by that
            // key, not by a record id.
            Ok(ClientFunctions.AddDashboardLayout(Net, new DashboardLayout { UserID = "user-1", TileLayout = "2x2" }));
            Ok(ClientFunctions.AddDashboardLayout(Net, new DashboardLayout { UserID = "user-2", TileLayout = "3x1" }));
            Assert.Equal(2, ClientFunctions.GetDashboardLayouts(Net).Count);
            Assert.Equal("3x1", ClientFunctions.GetDashboardLayoutByUserID(Net, "user-2").TileLayout);
            Ok(ClientFunctions.DeleteDashboardLayout(Net, "user-2"));
            Assert.Equal("user-1", Assert.Single(ClientFunctions.GetDashboardLayouts(Net)).UserID);
        }

        [Fact]
        public void SystemAndMisRulesAndMisCalls()
        {
            // System rules and MIS rules are separate lists, each with its own add, get and delete
            // calls.
            string rule = Ok(ClientFunctions.AddSystemRule(Net, new SystemRule { Name = "Disable leavers", Enabled = true }));
            Assert.Equal("Disable leavers", Assert.Single(ClientFunctions.GetSystemRules(Net)).Name);
            Ok(ClientFunctions.DeleteSystemRule(Net, rule));
            Assert.Empty(ClientFunctions.GetSystemRules(Net));

            string misRule = Ok(ClientFunctions.AddMISRule(Net, new MISRule { RuleName = "Sixth form", IsSixthForm = true }));
            Assert.True(Assert.Single(ClientFunctions.GetMISRules(Net)).IsSixthForm);
            Ok(ClientFunctions.DeleteMISRule(Net, misRule));
            Assert.Empty(ClientFunctions.GetMISRules(Net));

            // These MIS calls return a dictionary, and success is the "Result" entry equal to
            // "OK".
            Assert.Equal("OK", ClientFunctions.MISTest(Net)["Result"]);
            Assert.Equal("OK", ClientFunctions.UpdatePupilsFromMIS(Net)["Result"]);
            Assert.Equal("OK", ClientFunctions.UpdateStaffFromMIS(Net)["Result"]);
        }

        [Fact]
        public void SystemErrorsAndLogs()
        {
            // The screenshot is passed as a base64 string together with the message.
            int error = int.Parse(Ok(ClientFunctions.AddSystemError(Net, new SystemError { ErrorMessage = "Printer offline", ScreenShot = "c2hvdA==" })));
            // The arguments true, 0 and 100 are passed as they stand, and the single unactioned
            // error comes back with its message.
            Assert.Equal("Printer offline", Assert.Single(ClientFunctions.GetUnactionedSystemErrors(Net, true, 0, 100)).ErrorMessage);
            // After the error is marked as processed the test does not list again, so only
            // acceptance of the call is checked.
            Ok(ClientFunctions.SetSystemErrorProcessed(Net, error));
            Ok(ClientFunctions.WriteLog(Net, new LogEntry { LogType = "Info", LogMessage = "Backup finished" }));
        }

        [Fact]
        public void TranslationsLanguagesAndGuides()
        {
            // A translation is identified by the source phrase together with the ISO code, so the
            // same phrase is stored once for each language.
            Ok(ClientFunctions.UpdateTranslation(Net, new TranslatedPhrase { SourcePhrase = "Welcome", IsoCode = "cy", Translation = "Croeso" }));
            Ok(ClientFunctions.UpdateTranslation(Net, new TranslatedPhrase { SourcePhrase = "Welcome", IsoCode = "fr", Translation = "Bienvenue" }));

            // Asking for "cy" returns only the Welsh entry, not the French one.
            Assert.Equal("Croeso", Assert.Single(ClientFunctions.GetFullTranslation(Net, "cy")).Translation);
            Assert.Contains(ClientFunctions.getLanguages(Net, true), l => l.Isocode == "cy" && l.NativeName == "Cymraeg");
            Assert.Equal("Signing in visitors", Assert.Single(ClientFunctions.GetGuideList(Net)).Name);
            Assert.Contains("Signing in", ClientFunctions.GetGuide(Net, "guide-1"));
            // The process-wide certificate callback must be set, and it must reject a certificate
            // chain error when given null arguments.
            Assert.False(System.Net.ServicePointManager.ServerCertificateValidationCallback(null, null, null, System.Net.Security.SslPolicyErrors.RemoteCertificateChainErrors));
        }
    }
}
