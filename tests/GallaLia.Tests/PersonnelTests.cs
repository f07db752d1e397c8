/*
 * Runs the GallaLia client functions end to end against an API server of its own for each test,
 * covering personnel records, events, checks, scan codes, biometrics, staffing data, orders,
 * sites, trusts, quick scans, files, cores and the central sync. Since every test gets a new
 * server, counts such as four records or three events come only from what that test adds. Writes
 * go through ApiTest.Ok, which asserts the OK result and returns the new ID for later reads and
 * deletes. Sync and async forms of a call are mixed to show that they act on the same data.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using GallaLia.Central;
using GallaLia.Core;
using GallaLia.DoorAccess;
using Xunit;
using static SelvoNia.Structures;
using ClientFunctions = GallaLia.ClientFunctions;

namespace GallaLia.Tests
{
    /// <summary>Personnel (DBS) records, their events, checks and identification, staffing, orders, sites, trusts,
    /// devices, files, cores and the central sync.</summary>
    public class PersonnelTests : ApiTest
    {
        /// <summary>
        /// Sets only first name and surname, which is enough for the add and read-back checks.
        /// </summary>
        static DBSExtendedRecord Person(string first, string surname) =>
            new DBSExtendedRecord { BasicDetails = new DBSRecord { FirstName = first, Surname = surname } };

        [Fact]
        public async Task DbsRecordsAndImages()
        {
            // Four records are added by four different calls, single, list and two async forms, so
            // the count of 4 below shows that all four write to the same store.
            string id = Ok(ClientFunctions.AddDBSRecord(Net, Person("Sam", "Tester")));
            Ok(ClientFunctions.AddPersonnelRecords(Net, new List<DBSExtendedRecord> { Person("Jo", "Bloggs") }));
            Assert.True(await ClientFunctions.AddDBSRecordsAsync(Net, new[] { Person("Chris", "Sample") }));
            Ok(await ClientFunctions.AddPersonnelRecordsAsync(Net, new[] { Person("Lee", "Former") }));

            Assert.Equal("Tester", ClientFunctions.GetExtendedDBSRecord(Net, id).BasicDetails.Surname);
            Assert.Equal("Sam", ClientFunctions.GetBasicDBSRecord(Net, id).FirstName);
            Assert.Equal(4, ClientFunctions.GetExtendedDBSRecords(Net, true, true, true).Count);

            string png;
            // A 3 by 2 bitmap is saved as PNG and then Base64-encoded, the form ReplaceDBSImage
            // takes; the width of 3 read back shows the image survived the round trip.
            using (var bitmap = new Bitmap(3, 2))
            using (var stream = new MemoryStream())
            {
                bitmap.Save(stream, ImageFormat.Png);
                png = Convert.ToBase64String(stream.ToArray());
            }
            Ok(ClientFunctions.ReplaceDBSImage(Net, id, png));
            Assert.Equal(3, ClientFunctions.GetDBSImage(Net, id).Width);

            // After the delete, the extended read gives null rather than throwing, and the total
            // drops from 4 to 3.
            Ok(ClientFunctions.DeleteDBSRecord(Net, id));
            Assert.Null(ClientFunctions.GetExtendedDBSRecord(Net, id));
            Assert.Equal(3, ClientFunctions.GetExtendedDBSRecords(Net, true, true, true).Count);
        }

        [Fact]
        public async Task DbsEvents()
        {
            // Each person ID is a fresh GUID, which keeps the two people's events apart.
            string sam = Guid.NewGuid().ToString(), jo = Guid.NewGuid().ToString();
            Ok(ClientFunctions.AddDBSEvent(Net, new DBSEvent { DBSID = sam, EventType = "In", EventDateTime = DateTime.Now }));
            Ok(await ClientFunctions.AddDBSEventAsync(Net, new DBSEvent { DBSID = sam, EventType = "Out", EventDateTime = DateTime.Now }));
            Ok(ClientFunctions.FastAddDBSEvents(Net, new List<DBSEvent> { new DBSEvent { DBSID = jo, EventType = "In" } }));

            // The range runs from midnight today to midnight tomorrow; events come back in the
            // order added, each with its own EventID.
            var events = ClientFunctions.GetDBSEvents(Net, sam, DateTime.Today, DateTime.Today.AddDays(1));
            Assert.Equal(new[] { "In", "Out" }, events.Select(e => e.EventType));
            Assert.NotEqual(events[0].EventID, events[1].EventID);
            Assert.Equal(2, (await ClientFunctions.GetDBSEventsAsync(Net, sam, DateTime.Today, DateTime.Today.AddDays(1))).Count);
            // The all-events query covers both people, so it counts 3 where the per-person query
            // counts 2.
            Assert.Equal(3, ClientFunctions.GetAllDbsEvents(Net, DateTime.Today, DateTime.Today.AddDays(1), true, true, false, false).Count);
            Assert.Equal(3, (await ClientFunctions.GetAllDbsEventsAsync(Net, DateTime.Today, DateTime.Today.AddDays(1), true, true, false, false)).Count);
        }

        [Fact]
        public void Checks()
        {
            // Only the first check's ID is kept, for deleting it; the DBS check added below is a
            // separate link and does not change the ListChecks count of 2.
            string id = Ok(ClientFunctions.AddCheck(Net, new Check { CheckName = "Enhanced DBS" }));
            Ok(ClientFunctions.AddCheck(Net, new Check { CheckName = "Barred list" }));
            Ok(ClientFunctions.AddDBSCheck(Net, new DBSChecks { DBSID = Guid.NewGuid().ToString(), CheckType = "Enhanced DBS" }));

            Assert.Equal(2, ClientFunctions.ListChecks(Net).Count);
            Ok(ClientFunctions.DeleteCheck(Net, id));
            Assert.Equal("Barred list", Assert.Single(ClientFunctions.ListChecks(Net)).CheckName);
        }

        [Fact]
        public async Task ScanCodesFingerprintsAndFaceData()
        {
            string person = Guid.NewGuid().ToString();
            Ok(ClientFunctions.AddScanCode(Net, new ScanInfo { ScanID = "base111122", SystemID = person, ScanType = "Card" }));
            // Three scan codes come from three calls, and only the first is tied to this person.
            Assert.True(ClientFunctions.AddScancodes(Net, new[] { new ScanInfo { ScanID = "base111133", SystemID = Guid.NewGuid().ToString() } }));

            Assert.Equal(person, ClientFunctions.IdentifyScanCode(Net, "base111122").SystemID);
            Assert.Equal("base111122", Assert.Single(ClientFunctions.GetScanCodesByUserID(Net, person)).ScanID);
            // The async add and delete move the total to 3 and then 2, so the async forms act on
            // the same list as the sync ones.
            Assert.True(await ClientFunctions.AddScancodesAsync(Net, new[] { new ScanInfo { ScanID = "base111144" } }));
            Assert.Equal(3, ClientFunctions.ListAllScanCodes(Net).Count);
            Assert.True(await ClientFunctions.DeleteScancodesAsync(Net, new[] { "base111144" }));
            Assert.Equal(2, (await ClientFunctions.ListAllScanCodesAsync(Net)).Count);
            Ok(ClientFunctions.DeleteScanCode(Net, "base111122"));
            // Identifying a deleted code gives null.
            Assert.Null(ClientFunctions.IdentifyScanCode(Net, "base111122"));

            Ok(ClientFunctions.AddFingerPrint(Net, new FingerPrintInfo { UserId = person, FingerType = "Right index", Fingerprint = "AAEC" }));
            Ok(ClientFunctions.AddFingerPrint(Net, new FingerPrintInfo { UserId = person, FingerType = "Left index", Fingerprint = "AQID" }));
            Assert.Equal(2, ClientFunctions.ListFingerprints(Net, person).Count);
            // DeleteFingerPrint takes the person's ID and removes both of that person's prints at
            // once.
            Ok(ClientFunctions.DeleteFingerPrint(Net, person));
            Assert.Empty(ClientFunctions.ListFingerprints(Net, person));

            // DateRegistered is set to now, so the record is found by the query for today; the
            // byte array comes back unchanged.
            Ok(ClientFunctions.AddFaceData(Net, new FaceData { NorletraID = person, DataType = "Face", FaceFeature = new byte[] { 1, 2, 3 }, DateRegistered = DateTime.Now }));
            Assert.Equal(new byte[] { 1, 2, 3 }, Assert.Single(ClientFunctions.GetAllFaceData(Net, DateTime.Today)).FaceFeature);
        }

        [Fact]
        public void DepartmentsWorkingHoursAbsencesAndHolidayAllowances()
        {
            string person = Guid.NewGuid().ToString();
            // WorkingHoursPerDay is a TimeSpan, so 7.5 hours comes back as TotalHours 7.5.
            string department = Ok(ClientFunctions.AddDepartment(Net, new Department { Name = "Science", WorkingHoursPerDay = TimeSpan.FromHours(7.5) }));
            Assert.Equal(7.5, Assert.Single(ClientFunctions.ListDepartments(Net)).WorkingHoursPerDay.TotalHours);
            Ok(ClientFunctions.DeleteDepartment(Net, department));
            Assert.Empty(ClientFunctions.ListDepartments(Net));

            Ok(ClientFunctions.AddWorkingHours(Net, new List<WorkingHours> { new WorkingHours { LinkID = person, Day = 1 }, new WorkingHours { LinkID = person, Day = 2 } }));
            var hours = ClientFunctions.ListWorkingHours(Net, person);
            Assert.Equal(new[] { 1, 2 }, hours.Select(h => h.Day));
            // The ID for the delete is taken from the listed row, since AddWorkingHours adds both
            // days in one call.
            Ok(ClientFunctions.DeleteWorkingHours(Net, hours[0].ID));
            Assert.Equal(2, Assert.Single(ClientFunctions.ListWorkingHours(Net, person)).Day);

            Ok(ClientFunctions.AddAbsenceType(Net, new AbsenceType { Name = "Training" }));
            Assert.Equal("Training", Assert.Single(ClientFunctions.ListAbsenceType(Net)).Name);
            // The absence names its type by the string "Training", the name given to the absence
            // type added above.
            string absence = Ok(ClientFunctions.AddAbsence(Net, new Absence { DBSID = person, AbsenceType = "Training", DateFrom = DateTime.Today }));
            Assert.Equal(person, Assert.Single(ClientFunctions.ListAbsence(Net)).DBSID);
            Ok(ClientFunctions.DeleteAbsence(Net, absence));
            Assert.Empty(ClientFunctions.ListAbsence(Net));

            string allowance = Ok(ClientFunctions.AddHolidayAllowance(Net, new HolidayAllowance { DBSID = person, Year = 2026, allowance = 25 }));
            Assert.Equal(25, Assert.Single(ClientFunctions.ListHolidayAllowance(Net, person)).allowance);
            Ok(ClientFunctions.DeleteHolidayAllowance(Net, allowance));
            Assert.Empty(ClientFunctions.ListHolidayAllowance(Net, person));
        }

        [Fact]
        public void MealTypesOrdersAndBadgeOrders()
        {
            Ok(ClientFunctions.AddDMMealType(Net, new DMMealType { DMCode = "HOT", DMDescription = "Hot meal" }));
            Ok(ClientFunctions.AddDMMealType(Net, new DMMealType { DMCode = "PACK", DMDescription = "Packed lunch" }));
            // Meal types are deleted by their code, so "HOT" goes and only the packed lunch is
            // left.
            Ok(ClientFunctions.DeleteDMMealType(Net, "HOT"));
            Assert.Equal("Packed lunch", Assert.Single(ClientFunctions.GetDMMealTypes(Net)).DMDescription);

            string order = Ok(ClientFunctions.AddOrder(Net, new Order { Item = "Lanyard", Qty = 10 }));
            Assert.Equal(10, Assert.Single(ClientFunctions.GetOrders(Net)).Qty);
            Ok(ClientFunctions.DeleteOrder(Net, order));
            Assert.Empty(ClientFunctions.GetOrders(Net));

            string badge = Ok(ClientFunctions.AddBadgeOrder(Net, new BadgeOrder { NameOnCard = "Sam Tester", OrderType = "Staff" }));
            // Badge orders are listed by order type, so asking for "Staff" finds the one added
            // with that type.
            Assert.Equal("Sam Tester", Assert.Single(ClientFunctions.GetBadgeOrders(Net, "Staff")).NameOnCard);
            Ok(ClientFunctions.DeleteBadgeOrder(Net, badge));
            Assert.Empty(ClientFunctions.GetBadgeOrders(Net, "Staff"));
            Ok(ClientFunctions.AddSavedBadgeOrder(Net, new SavedBadgeOrder { Description = "New staff", Quantity = 3 }));
            // Saved badge orders are a separate list, unaffected by the badge order deleted above.
            Assert.Equal(3, Assert.Single(ClientFunctions.GetSavedBadgeOrders(Net)).Quantity);
        }

        [Fact]
        public void Sites()
        {
            string id = Ok(ClientFunctions.AddSite(Net, new SiteInfo { SiteName = "North campus" }));
            Ok(ClientFunctions.AddSite(Net, new SiteInfo { SiteName = "South campus" }));

            Assert.Equal("North campus", ClientFunctions.GetSite(Net, id).SiteName);
            Assert.Equal(2, ClientFunctions.GetSites(Net).Count);
            Ok(ClientFunctions.DeleteSite(Net, id));
            Assert.Equal("South campus", Assert.Single(ClientFunctions.GetSites(Net)).SiteName);
        }

        [Fact]
        public void Trusts()
        {
            string trust = Ok(ClientFunctions.AddTrust(Net, new Trust { Description = "Northfield Trust", BaseURL = "http://127.0.0.1:1/" }));
            Assert.Equal("Northfield Trust", Assert.Single(ClientFunctions.GetTrusts(Net)).Description);
            string person = Ok(ClientFunctions.AddDBSRecord(Net, Person("Sam", "Tester")));
            Assert.Equal("Tester", ClientFunctions.GetPersonnelRecordForTrust(Net, person).Surname);
            // The scan code carries the trust's ID, which is how GetTrustScanCodes lists it.
            Ok(ClientFunctions.AddScanCode(Net, new ScanInfo { ScanID = "trust-card", TrustID = trust }));
            Assert.Equal("trust-card", Assert.Single(ClientFunctions.GetTrustScanCodes(Net)).ScanID);
            Ok(ClientFunctions.DeleteTrust(Net, trust));
            Assert.Empty(ClientFunctions.GetTrusts(Net));
        }

        [Fact]
        public void QuickScans()
        {
            // Quick scans are keyed by MAC address, which is also what DeleteQuickScan takes,
            // leaving only the Gate entry.
            Ok(ClientFunctions.UpdateQS(Net, new QuickScan { MacAddress = "00-11-22-33-44-55", LocID = "Reception" }));
            Ok(ClientFunctions.UpdateQS(Net, new QuickScan { MacAddress = "00-11-22-33-44-66", LocID = "Gate" }));

            Assert.Equal(2, ClientFunctions.GetQuickScans(Net).Count);
            Ok(ClientFunctions.DeleteQuickScan(Net, "00-11-22-33-44-55"));
            Assert.Equal("Gate", Assert.Single(ClientFunctions.GetQuickScans(Net)).LocID);
        }

        [Fact]
        public void Files()
        {
            string id = Ok(ClientFunctions.AddFile(Net, new SelvoNia.Structures.FileInfo { FileName = "agreement.pdf", UsedBy = "Visitors", FileContent = "JVBERi0=" }));
            Ok(ClientFunctions.AddFile(Net, new SelvoNia.Structures.FileInfo { FileName = "map.png", UsedBy = "Evacuation" }));

            Assert.Equal("agreement.pdf", ClientFunctions.GetFile(Net, id, true).FileName);
            Assert.Equal(2, ClientFunctions.ListFiles(Net, "Visitors", false).Count);
            Ok(ClientFunctions.DeleteFile(Net, id));
            // After the first file is deleted, the other is looked up by its name together with
            // its UsedBy value.
            Assert.Equal("map.png", Assert.Single(ClientFunctions.GetFileByName(Net, "map.png", "Evacuation")).FileName);
        }

        [Fact]
        public void Cores()
        {
            // Register returns the new core with its generated ID, which the lookups, CheckCore
            // and locking then use; a random GUID fails CheckCore.
            var core = RegistrationFunctions.Register(Net, "hw-1", "Reception core", "Reception 1/2");
            RegistrationFunctions.Register(Net, "hw-2", "Gate core", "Gate");

            Assert.Equal("Reception 1/2", RegistrationFunctions.GetRegisteredCoreByID(Net, core.ID).LocationName);
            Assert.Equal(2, RegistrationFunctions.GetAllRegisteredCores(Net).Count);
            Assert.True(ClientFunctions.CheckCore(Net, core.ID.ToString()));
            Assert.False(ClientFunctions.CheckCore(Net, Guid.NewGuid().ToString()));
            Assert.True(LockingFunctions.LockCoresByID(Net, new[] { core.ID }));

            Ok(CoreInstructionFunctions.AddCoreInstruction(Net, new SelvoNia.CoreInstruction { CoreID = core.ID, Instruction = "Restart" }));
            Ok(CoreInstructionFunctions.AddCoreInstruction(Net, new SelvoNia.CoreInstruction { CoreID = Guid.NewGuid(), Instruction = "Update" }));
            // Instructions are listed per core ID, so the one sent to a random GUID is left out.
            Assert.Equal("Restart", Assert.Single(CoreInstructionFunctions.GetCoreInstructions(Net, core.ID)).Instruction);
        }

        [Fact]
        public async Task CentralClientAndServerSync()
        {
            // A new GUID serves both as the satellite that collects and, later, as the local
            // satellite's ID.
            var satellite = Guid.NewGuid();
            Assert.True(ServerFunctions.SyncDBSRecords(Net, new[] { Person("Sam", "Tester") }));
            var records = await ServerFunctions.CollectDBSRecordsAsync(Net, DateTime.Today, satellite);
            Assert.Equal("Tester", Assert.Single(records).BasicDetails.Surname);
            Assert.Equal("Sam", Central.ClientFunctions.GetDbsRecord(Net, records[0].BasicDetails.ID).FirstName);
            Assert.Equal("Sam", (await Central.ClientFunctions.GetDbsRecordAsync(Net, records[0].BasicDetails.ID)).FirstName);
            Assert.True(await ServerFunctions.SyncDBSRecordsAsync(Net, records));
            // Syncing the collected record back still leaves one record, so syncing the same
            // record again adds no copy.
            Assert.Single(await ServerFunctions.CollectDBSRecordsAsync(Net, DateTime.Today, satellite));

            Assert.True(await ServerFunctions.SyncDBSEventsAsync(Net, new[] { new DBSEvent { DBSID = records[0].BasicDetails.ID, EventType = "In" } }));
            Assert.Equal("In", Assert.Single(ServerFunctions.CollectDBSEvents(Net, DateTime.Today, satellite)).EventType);
            Assert.True(ServerFunctions.SyncDBSEvents(Net, new[] { new DBSEvent { DBSID = records[0].BasicDetails.ID, EventType = "Out" } }));
            // The async and sync event syncs add to one list, giving 2 events.
            Assert.Equal(2, (await ServerFunctions.CollectDBSEventsAsync(Net, DateTime.Today, satellite)).Count);

            Assert.True(await ServerFunctions.SyncScancodesAsync(Net, new[] { new ScanInfo { ScanID = "base111122" } }));
            Assert.Equal("base111122", Assert.Single(await ServerFunctions.CollectAllScaninfoAsync(Net)).ScanID);

            Assert.True(await ServerFunctions.SyncSatelliteInfoAsync(Net, new SatelliteInfo { ID = satellite, Name = "North campus", LocalSatellite = true }));
            Assert.Equal("North campus", Assert.Single(await ServerFunctions.CollectSatelliteInfoAsync(Net)).Name);
            // The satellite synced with LocalSatellite set is the one the central client returns
            // as local.
            Assert.Equal(satellite, Central.ClientFunctions.CollectLocalSatelliteInfo(Net).ID);
            Assert.Equal(satellite, (await Central.ClientFunctions.CollectLocalSatelliteInfoAsync(Net)).ID);
        }

        [Fact]
        public void DoorAccessDoors()
        {
            // Door devices come back as 4704259 then 2244089, the same two addresses the door form
            // lists.
            Assert.Equal(new[] { 4704259, 2244089 }, DoorAccessFunctions.GetDoors(Net).Select(d => d.DeviceId));
        }
    }
}
