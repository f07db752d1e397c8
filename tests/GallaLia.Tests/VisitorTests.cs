/*
 * Exercises visitor-side client calls and the company calls. These cover signing visitors in, out
 * and back in, photos and signatures, prebooked visitors and events, groups, companies, on-screen
 * messages, incidents and notifications. A typical test creates two records so that a filtered
 * read or a delete can be shown to touch only one of them. Ids returned by the add calls are
 * written back onto the objects, and those objects are then sent to the update and delete calls.
 * Most delete checks expect null, an empty list, or a dictionary whose "Result" is "Fail".
 */
using System;
using System.Collections.Generic;
using System.Linq;
using GallaLia.Company;
using Xunit;
using static SelvoNia.Structures;

namespace GallaLia.Tests
{
    /// <summary>Visitors, their photos and signatures, prebooked visitors and events, groups, companies and what is
    /// shown or recorded about them.</summary>
    public class VisitorTests : ApiTest
    {
        /// <summary>
        /// Builds a visitor with only BasicDetails filled in and no VisitorID, which the caller
        /// sets from the sign-in result. VisitorDate is the current time, so the visitor falls
        /// inside today's date ranges.
        /// </summary>
        static ExtendedVisitorDetails Visitor(string name) => new ExtendedVisitorDetails
        {
            BasicDetails = new BasicVisitorDetails { VisitorName = name, CompanyName = "Acme Builders", Visiting = "Office", VisitorDate = DateTime.Now },
        };

        [Fact]
        public void VisitorsSignInOutAndBackIn()
        {
            var pat = Visitor("Zoë Example");
            // The id returned by sign-in is stored on the object, because SignVisitorOut is later
            // sent the whole object and has to identify the visitor.
            pat.BasicDetails.VisitorID = Ok(ClientFunctions.SignInVisitor(Net, pat));
            Ok(ClientFunctions.SignInVisitor(Net, Visitor("Sam Tester")));

            // With the three flags and the empty string given here, both visitors signed in today
            // are returned.
            Assert.Equal(2, ClientFunctions.getVisitorDetailsByDate(Net, DateTime.Today, DateTime.Today.AddDays(1), true, true, false, "").Count);
            Assert.Equal("Zoë Example", ClientFunctions.GetVisitorDetailsById(Net, pat.BasicDetails.VisitorID, true, true).BasicDetails.VisitorName);

            pat.BasicDetails.LastActivity = "Signed out";
            // Sign-out returns the visitor's id, and the LastActivity set just above is what reads
            // back afterwards.
            Assert.Equal(pat.BasicDetails.VisitorID, Ok(ClientFunctions.SignVisitorOut(Net, pat)));
            Assert.Equal("Signed out", ClientFunctions.GetVisitorDetailsById(Net, pat.BasicDetails.VisitorID, false, false).BasicDetails.LastActivity);
            // The result of signing back in includes the visitor's id.
            Assert.Contains(pat.BasicDetails.VisitorID, ClientFunctions.SignVisitorBackIn(Net, pat.BasicDetails.VisitorID, "partner", "device"));
            Ok(ClientFunctions.SignVisitorInAgain(Net, pat.BasicDetails.VisitorID, "Reception", "site-1"));
            Ok(ClientFunctions.UpdateComments(Net, pat.BasicDetails.VisitorID, "Collected badge"));
            // Comments are updated twice, once by id with text and once through a VisitorComment
            // object, and neither is read back.
            Ok(ClientFunctions.UpdateVisitorComment(Net, new VisitorComment { VisitorID = pat.BasicDetails.VisitorID, Comment = "Collected badge" }));

            // The expected company and visitor name are not among those signed in by this test, so
            // both assertions depend on data the backend already returns for today.
            Assert.Contains("Northfield Council", ClientFunctions.GetVisitorCompanyList(Net, DateTime.Today, DateTime.Today));
            Assert.Contains(ClientFunctions.GetVisitorNameList(Net, DateTime.Today, DateTime.Today), v => v.Name == "Jo Bloggs");

            Ok(ClientFunctions.DeleteVisitor(Net, pat.BasicDetails.VisitorID));
            // Once deleted, a visitor reads back as null.
            Assert.Null(ClientFunctions.GetVisitorDetailsById(Net, pat.BasicDetails.VisitorID, false, false));
        }

        [Fact]
        public void VisitorPhotosAndSignatures()
        {
            string id = Guid.NewGuid().ToString();
            Ok(ClientFunctions.addVisitorPhoto(Net, new VisitorImage { VisitorID = id, Image = "iVBORw0KGgo=", Thumbnail = "thumb" }));
            // A second photo under another id shows that the lookups below return only the photo
            // asked for.
            Ok(ClientFunctions.addVisitorPhoto(Net, new VisitorImage { VisitorID = Guid.NewGuid().ToString(), Image = "other" }));

            Assert.Equal("iVBORw0KGgo=", ClientFunctions.GetVisitorPhoto(Net, id, false)["Image"]);
            // Only the first id is requested, and with IncludeThumbnails set the thumbnail comes
            // back as well.
            var photos = ClientFunctions.GetVisitorPhotos(Net, new getVisitorPhotosRequest { LitOfIds = new List<string> { id }, IncludeThumbnails = true });
            Assert.Equal("thumb", Assert.Single(photos).Thumbnail);
            Ok(ClientFunctions.DeleteVisitorPhoto(Net, id));
            // After deletion the single-photo lookup returns "Result" = "Fail" instead of an
            // image.
            Assert.Equal("Fail", ClientFunctions.GetVisitorPhoto(Net, id, false)["Result"]);

            Ok(ClientFunctions.AddVisitorSignature(Net, id, "c2lnbmF0dXJl"));
            // The single-signature result is a dictionary keyed by the visitor id, and the value
            // is the stored string.
            Assert.Equal("c2lnbmF0dXJl", ClientFunctions.GetVisitorSignature(Net, id)[id]);
            // An id with no signature is left out of the batch result instead of being returned as
            // an empty entry, which leaves exactly one.
            var signature = Assert.Single(ClientFunctions.GetVisitorSignatures(Net, new List<string> { id, "no-signature" }));
            Assert.Equal(new[] { id, "c2lnbmF0dXJl" }, new[] { signature.VisitorID, signature.Signature });
            Ok(ClientFunctions.DeleteVisitorSignature(Net, id));
            Assert.Equal("Fail", ClientFunctions.GetVisitorSignature(Net, id)["Result"]);
            // After deletion the batch lookup is empty as well.
            Assert.Empty(ClientFunctions.GetVisitorSignatures(Net, new List<string> { id }));
        }

        [Fact]
        public void PrebookedVisitorsEventsAttendeesAndRecurringEvents()
        {
            // The event runs from 18:00 to 20:00 today, so it falls inside the range from today to
            // tomorrow.
            var evening = new EventDetails { EventName = "Open evening", StartDateTime = DateTime.Today.AddHours(18), EndDateTime = DateTime.Today.AddHours(20) };
            evening.EventID = Ok(ClientFunctions.AddEvent(Net, evening));
            Assert.Equal("Open evening", Assert.Single(ClientFunctions.GetEventsByDate(Net, DateTime.Today, DateTime.Today.AddDays(1), false)).EventName);

            var attendee = new ExtendedPrebookDetails { BasicDetails = new BasicPreBookedDetails { FirstName = "Jo", Surname = "Bloggs", EventID = evening.EventID } };
            string attendeeId = Ok(ClientFunctions.AddUnbookedAttendee(Net, attendee));
            // This attendee belongs to a different event id, so the attendee list for the evening
            // still holds only the one added before it.
            Ok(ClientFunctions.SignInPrebookedFirstTime(Net, new ExtendedPrebookDetails { BasicDetails = new BasicPreBookedDetails { FirstName = "Al", Surname = "Other", EventID = "another" } }));
            Assert.Equal("Bloggs", Assert.Single(ClientFunctions.GetAttendees(Net, evening.EventID, false, false)).BasicDetails.Surname);
            Assert.Equal("Jo", ClientFunctions.GetEventAttendee(Net, attendeeId, false, false).BasicDetails.FirstName);
            // The unbooked attendee counts as present at the evening.
            Assert.Equal(1, ClientFunctions.CountEventAttendeesPresent(Net, evening.EventID));
            // Both prebooked people are returned for today, whichever event they belong to.
            Assert.Equal(2, ClientFunctions.GetPrebookedVisitors(Net, DateTime.Today, DateTime.Today, true, true, false, false).Count);

            string prebookId = Ok(ClientFunctions.AddPrebookedVisitor(Net, new BasicPreBookedDetails { FirstName = "Chris", Surname = "Sample" }));
            Ok(ClientFunctions.DeletePrebookedVisitor(Net, prebookId));
            // A second delete of the same prebooked visitor gives "Result" = "Fail".
            Assert.Equal("Fail", ClientFunctions.DeletePrebookedVisitor(Net, prebookId)["Result"]);
            Ok(ClientFunctions.DeleteEvent(Net, evening.EventID));
            Assert.Empty(ClientFunctions.GetEventsByDate(Net, DateTime.Today, DateTime.Today.AddDays(1), false));

            var weekly = new RecurringEventDetails { EventName = "Governors", Description = "Weekly" };
            // The recurring event's id is written back onto the object and used for the get and
            // the delete.
            weekly.EventID = Ok(ClientFunctions.AddRecurringEvent(Net, weekly));
            Assert.Equal("Governors", ClientFunctions.GetRecurringEvent(Net, weekly.EventID).EventName);
            Assert.Single(ClientFunctions.GetRecurringEvents(Net));
            Ok(ClientFunctions.DeleteRecurringEvent(Net, weekly.EventID));
            Assert.Empty(ClientFunctions.GetRecurringEvents(Net));
        }

        [Fact]
        public void GroupsAndMembers()
        {
            // Group ids are ints, yet GetGroupMembers, DeleteGroupMember and DeleteGroup take them
            // as strings.
            int groupId = int.Parse(Ok(ClientFunctions.AddGroup(Net, new GroupDetails { GroupName = "Year 7 parents", Enabled = true })));
            Ok(ClientFunctions.AddGroup(Net, new GroupDetails { GroupName = "Governors" }));
            Ok(ClientFunctions.AddGroupMember(Net, new GroupMember { GroupID = groupId, FirstName = "Jo", Surname = "Bloggs" }));
            // AddGroupMembers adds a list in one call, and members come back in the order they
            // were added.
            Ok(ClientFunctions.AddGroupMembers(Net, new List<GroupMember> { new GroupMember { GroupID = groupId, FirstName = "Sam", Surname = "Tester" } }));

            Assert.Equal(2, ClientFunctions.GetGroups(Net).Count);
            var members = ClientFunctions.GetGroupMembers(Net, groupId.ToString());
            Assert.Equal(new[] { "Bloggs", "Tester" }, members.Select(m => m.Surname));
            // Each member gets its own MemberID, and that id is what DeleteGroupMember removes.
            Assert.NotEqual(members[0].MemberID, members[1].MemberID);

            Ok(ClientFunctions.DeleteGroupMember(Net, members[0].MemberID.ToString()));
            Assert.Equal("Tester", Assert.Single(ClientFunctions.GetGroupMembers(Net, groupId.ToString())).Surname);
            Ok(ClientFunctions.DeleteGroup(Net, groupId.ToString()));
            Assert.Equal("Governors", Assert.Single(ClientFunctions.GetGroups(Net)).GroupName);
        }

        [Fact]
        public void Companies()
        {
            var acme = new SelvoNia.Company { Name = "Acme Builders", Enabled = true };
            // AddCompany yields the new GUID as a string, and it is kept on the object for use as
            // CompanyID.
            acme.ID = Guid.Parse(Ok(CompanyFunctions.AddCompany(Net, acme)));
            Ok(CompanyFunctions.AddCompany(Net, new SelvoNia.Company { Name = "Northfield Council" }));
            // Extended fields are name and value pairs attached to a company, and they come back
            // in the order they were added.
            Ok(CompanyFunctions.AddExtendedCompany(Net, new SelvoNia.ExtendedCompany { CompanyID = acme.ID, FieldName = "Contact", Value = "Pat" }));
            Ok(CompanyFunctions.AddExtendedCompany(Net, new SelvoNia.ExtendedCompany { CompanyID = acme.ID, FieldName = "Phone", Value = "0100" }));

            Assert.Equal(2, CompanyFunctions.GetCompanyList(Net, true).Count());
            Assert.Equal(new[] { "Contact", "Phone" }, CompanyFunctions.GetExtendedCompany(Net, acme.ID.ToString()).Select(e => e.FieldName));
            Ok(CompanyFunctions.DeleteCompany(Net, acme.ID));
            // Deleting the first company leaves the second in the list.
            Assert.Equal("Northfield Council", Assert.Single(CompanyFunctions.GetCompanyList(Net, true)).Name);
        }

        [Fact]
        public void HudAndInViewMessages()
        {
            Ok(ClientFunctions.AddHUDMessage(Net, new HUDMessage { DBSID = "staff-1", Comment = "Visitor waiting", DateAdded = DateTime.Now }));
            Assert.Equal("Visitor waiting", Assert.Single(ClientFunctions.GetRecentHUDMessages(Net)).Comment);
            // The message just added also counts as new.
            Assert.Single(ClientFunctions.CheckNewHUDMessages(Net));

            Ok(ClientFunctions.AddInViewMessage(Net, new InViewMessage { MessageContents = "Fire drill at 2pm", MessageTime = DateTime.Now }));
            Assert.Equal("Fire drill at 2pm", Assert.Single(ClientFunctions.GetInViewMessages(Net, DateTime.Today, DateTime.Today.AddDays(1))).MessageContents);
        }

        [Fact]
        public void Incidents()
        {
            string id = Ok(ClientFunctions.AddIncident(Net, new Incident { PersonID = "pupil-1", IncidentType = "Trip", IncidentDatetime = DateTime.Now }));
            // This incident has no IncidentDatetime, yet it still falls inside today's range
            // below.
            Ok(ClientFunctions.AddIncident(Net, new Incident { PersonID = "pupil-2", IncidentType = "Burn" }));

            Assert.Equal("Trip", ClientFunctions.GetIncidentById(Net, id).IncidentType);
            Assert.Equal("pupil-2", Assert.Single(ClientFunctions.GetIncidentByPersonId(Net, "pupil-2")).PersonID);
            Assert.Equal(2, ClientFunctions.GetIncidentsByDateRange(Net, DateTime.Today, DateTime.Today.AddDays(1)).Count);
            Ok(ClientFunctions.DeleteIncident(Net, id));
            Assert.Null(ClientFunctions.GetIncidentById(Net, id));
        }

        [Fact]
        public void Notifications()
        {
            int id = int.Parse(Ok(ClientFunctions.AddNotification(Net, new Notification { Name = "Late visitor", Enabled = true })));
            Ok(ClientFunctions.AddNotificationHistory(Net, new NotificationHistory { NotificationID = id, Name = "Late visitor", NotificationDate = DateTime.Now }));
            // The history row for id + 1 is not linked to this notification, so the lookup by id
            // returns only the first row.
            Ok(ClientFunctions.AddNotificationHistory(Net, new NotificationHistory { NotificationID = id + 1, Name = "Other" }));

            Assert.Equal("Late visitor", Assert.Single(ClientFunctions.GetNotifications(Net)).Name);
            Assert.Equal("Late visitor", Assert.Single(ClientFunctions.GetHistoryByNotificationId(Net, id.ToString())).Name);
            Ok(ClientFunctions.DeleteNotification(Net, id.ToString()));
            // Only the notification list is checked after the delete.
            Assert.Empty(ClientFunctions.GetNotifications(Net));
        }
    }
}
