' Declares the data shapes passed between the program's parts: enums for three-way flags and
' record-state choices, a few value-type structures, and many plain classes of public fields. No
' type here has methods, so every value comes from whoever fills the object, and unset fields keep
' their type defaults: Nothing, 0, False, or 1 January 0001 for a plain Date. Many classes carry
' tags such as DatabaseTableName, DatabaseFieldName, DatabaseFieldType, DisplayType and
' NonPersistent, which attach a table or column name and a type that can differ from the field's
' own. Composite classes such as ExtendedVisitorDetails, DBSExtendedRecord and
' ExtendedEventDetails nest a basic record with lists of related records. The job classes near the
' end are small payloads, several of which wrap records declared elsewhere in this class.
Imports System.Data.Common
Imports System.IO
Imports Newtonsoft.Json
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Runtime.Serialization
''' <summary>
''' The outer class holds nothing but nested types, so from outside every type is reached through
''' it, for example Structures.DBSRecord or Structures.CourtOrder.
''' </summary>
Public Class Structures

    ''' <summary>
    ''' Yes is 1 and No is 0, so a stored 0/1 flag converts straight to No/Yes, and Unknown takes 2
    ''' as a third state. Because 0 is No, an enum field left unset, such as CourtOrder on a new
    ''' EmergencyContact, reads as No rather than Unknown. VB enums accept any Integer, so a value
    ''' like 3 still converts but matches no named member.
    ''' </summary>
    Public Enum CourtOrder
        Yes = 1
        No = 0
        Unknown = 2
    End Enum

    ''' <summary>
    ''' Uses the same 0/1/2 layout as CourtOrder, so the two enums line up number for number, but
    ''' they are distinct types and need a cast to move a value between them. An unset field of this
    ''' type is 0, which is No.
    ''' </summary>
    Public Enum ParentalResponsibility
        Yes = 1
        No = 0
        Unknown = 2
    End Enum

    ''' <summary>
    ''' The three values pair two forced settings with one date-driven setting.
    ''' PupilEnrolmentDetails holds a field of this type beside EnrolmentStartDate and
    ''' EnrolmentEndDate, the dates that sit with UseEnrolmentDates. PupilEnrolmentDetails has no
    ''' initializer, so a new one starts at 0, ForceToEnabled.
    ''' </summary>
    Public Enum SetPupilRecordState
        ForceToEnabled = 0
        ForceToDisabled = 1
        UseEnrolmentDates = 2
    End Enum

    ''' <summary>
    ''' Keeps the same numbers as SetPupilRecordState, 0, 1 and 2, with UseContractDates as the
    ''' date-driven choice, which sits with EmploymentStartDate and EmploymentEndDate on
    ''' StaffContractDetails. StaffContractDetails initialises its field to ForceToDisabled, so a
    ''' fresh contract entry starts at 1, not 0 as the pupil case does.
    ''' </summary>
    Public Enum SetStaffRecordState
        ForceToEnabled = 0
        ForceToDisabled = 1
        UseContractDates = 2
    End Enum

    ''' <summary>
    ''' Fields declared with Dim in a VB Structure are Public. Assigning this structure copies the
    ''' two references, not the objects behind them, so two copies share one PupilRecord and one
    ''' event list; both are Nothing on a default instance.
    ''' </summary>
    Public Structure PupilWithEvents
        Dim PupilRec As PupilRecord
        Dim PupilEvents As List(Of PupilEvent)
    End Structure

    ''' <summary>
    ''' All three fields are strings, UserType included, so it is free text rather than an enum and
    ''' any comparison against it is a string comparison.
    ''' </summary>
    Public Structure FingerPrintResponse
        Dim MainId As String
        Dim PersonId As String
        Dim UserType As String
    End Structure

    ''' <summary>
    ''' Value-type counterpart of MasterAuth further down, with the same six Boolean fields in the
    ''' same order. A default instance has every flag False, AuthOK included. VB has no implicit
    ''' conversion between the two types, so moving between them is a field-by-field copy.
    ''' </summary>
    Public Structure CRMasterAuth
        Dim AuthOK As Boolean
        Dim StudentAccess As Boolean
        Dim VisitorAccess As Boolean
        Dim StaffAccess As Boolean
        Dim StaffUpload As Boolean
        Dim StudentUpload As Boolean
    End Structure

    ''' <summary>
    ''' Has the same seven string fields as CMStudentInfo; StudentInfo adds DateOfBirth, also as a
    ''' string, so none of the three holds a parsed date.
    ''' </summary>
    Public Structure CRStudentInfo
        Dim UPN As String
        Dim FirstName As String
        Dim Surname As String
        Dim YearGroup As String
        Dim FormGroup As String
        Dim PersonID As String
        Dim AdditionalInfo As String
    End Structure

    Public Structure CRStaffInfo
        Dim StaffID As String
        Dim FirstName As String
        Dim Surname As String
        Dim Status As String
    End Structure

    ''' <summary>
    ''' Attendees is a list reference, so copying this structure leaves both copies pointing at one
    ''' list, while ClubDetails is itself a structure and is copied by value.
    ''' </summary>
    Public Structure CRClubAttendance
        Dim Attendees As List(Of CRStudentInfo)
        Dim ClubDetails As CRClubInfo
    End Structure

    ''' <summary>
    ''' ClubDate and ClubTime are both Date, and each VB Date carries a calendar day and a time of
    ''' day together, so the split between the two fields lies in how callers fill them, not in
    ''' their types.
    ''' </summary>
    Public Structure CRClubInfo
        Dim ClubID As String
        Dim ClubName As String
        Dim ClubDate As Date
        Dim ClubTime As Date
    End Structure

    ''' <summary>
    ''' Matches EventInfo field for field in name and type; EventTemplateID is a string, the same
    ''' type as TemplateID on CREventTemplate.
    ''' </summary>
    Public Structure CREventInfo
        Dim EventID As String
        Dim EventName As String
        Dim EventDate As Date
        Dim EventTime As Date
        Dim EventTemplateID As String
    End Structure


    ''' <summary>
    ''' Value-type counterpart of EventTemplate with matching Ask and Default pairs; a default
    ''' instance has every Ask flag, TakePhoto and the other Booleans False and every default string
    ''' Nothing.
    ''' </summary>
    Public Structure CREventTemplate
        Dim TemplateID As String
        Dim TemplateName As String
        Dim AskVisiting As Boolean
        Dim DefaultVisiting As String
        Dim AskCompanyName As Boolean
        Dim DefaultCompany As String
        Dim AskVehicle As Boolean
        Dim TakePhoto As Boolean
        Dim PrintBagde As Boolean
        Dim AllowUnregisterdAttendees As Boolean
        Dim SignInMessage As String
    End Structure

    ''' <summary>
    ''' DateOfArrival and ArrivalTime are separate Date fields, each holding a full date and time.
    ''' EventID shares its name and string type with CREventInfo.EventID.
    ''' </summary>
    Public Structure CRPreBookedVisitor
        Dim AttendeeID As String
        Dim EventID As String
        Dim FirstName As String
        Dim Surname As String
        Dim Company As String
        Dim VehicleReg As String
        Dim EMailAddress As String
        Dim Visiting As String
        Dim NotifyEMail As String
        Dim DateOfArrival As Date
        Dim ArrivalTime As Date
    End Structure

    ''' <summary>
    ''' DBSID is a Guid here, whereas most DBSID fields elsewhere in this class are strings tagged
    ''' DbType.Guid, so moving a value between them needs Guid.Parse one way and ToString the other.
    ''' Image is a string, like DBSRecord.Image.
    ''' </summary>
    Public Class SyncDBSImageToMasterJob
        Public DBSID As Guid
        Public Image As String
        Public TakePhotoOnSignIn As Boolean
    End Class

    ''' <summary>
    ''' IssueDate is a DateTime but EndDate is a string, so comparing or ordering the two needs
    ''' EndDate parsed first, and that parse fails on text that is not a date.
    ''' </summary>
    Public Class LicenceInfo
        Public LicenceID As String
        Public LicenceType As String
        Public LicenceDescription As String
        Public IssueDate As DateTime
        Public IssuedBy As String
        Public EndDate As String
        Public DeviceID As String
        Public DeviceThumbPrint As String
        Public DeviceType As String
    End Class

    ''' <summary>
    ''' Tagged with the table name Visitors, and two fields carry column names that differ from
    ''' their own: VisitorName goes with Name and CompanyName with Company. VisitorDate and Expires
    ''' are nullable, so Nothing marks an unset date, while LastActivityTime is a plain Date whose
    ''' unset value is 1 January 0001.
    ''' </summary>
    <DatabaseTableName("Visitors")> _
    Public Class BasicVisitorDetails
        ''' <summary>
        ''' Held as a String but tagged DbType.Guid with String as its display type, the pattern
        ''' shared by every Guid-tagged id in this class; the text form of a Guid that fits such a
        ''' field is 36 characters in an 8-4-4-4-12 layout.
        ''' </summary>
        <DisplayType(GetType(String)), DatabaseFieldType(DbType.Guid)> Public VisitorID As String
        <DatabaseFieldName("Name")> Public VisitorName As String
        Public Visiting As String
        <DatabaseFieldName("Company")> Public CompanyName As String
        Public VehicleReg As String
        <DatabaseFieldType(DbType.Guid), DisplayType(GetType(String))> Public DBSID As String
        Public EventID As String
        Public AttendeeID As String
        Public BarcodeID As String
        Public VisitorDate As DateTime?
        Public LastActivity As String
        Public LastActivityTime As Date
        Public LastLocation As String
        Public Expires As Date?
        Public Comments As String
        <DisplayType(GetType(String)), DatabaseFieldType(DbType.Guid)> Public StaffID As String
        Public SiteID As String
        ''' <summary>
        ''' Recognised is a plain Boolean beside the Guid-tagged VisitorRecognisedId;
        ''' VisitorActivity repeats both and adds RecognisedConfidence, so a visit and each of its
        ''' activity rows can hold their own recognition values.
        ''' </summary>
        Public Recognised As Boolean
        <DatabaseFieldType(DbType.Guid), DisplayType(GetType(String))> Public VisitorRecognisedId As String
        ''' <summary>
        ''' Both are Integers, 0 when unset; FullVisitorDetails and VisitorActivity have fields of
        ''' the same names and type, so values copy across by name without conversion.
        ''' </summary>
        Public TimeToSignIn As Integer
        Public TimeToSignOut As Integer
        Public VisitingAutoSelected As Boolean
        Public TrustID As String
        ''' <summary>
        ''' The only field in this class tagged NonPersistent. It holds a System.Drawing.Image,
        ''' which wraps GDI+ resources and implements IDisposable.
        ''' </summary>
        <NonPersistent> public DecodedImage as Image
        public AllowVisitorMemory as boolean
        ''' <summary>
        ''' A nullable Guid, so Nothing means no company is set; CompanyVisiting is a separate
        ''' string and can hold a value whether or not CompanyID is set.
        ''' </summary>
        Public CompanyID As Guid?
        Public CompanyVisiting As String
    End Class

    ''' <summary>
    ''' Same two-string shape as MISImageKeypair and CMStudentImages under different field names, so
    ''' moving data among the three is a field-by-field copy.
    ''' </summary>
    Public Class PersonImage
        Public PersonID As String
        Public Image As String
    End Class

    ''' <summary>
    ''' Each entry carries a ContactID, the same name and type as EmergencyContact.ContactID, so a
    ''' flat list of numbers can be grouped back under contacts by that value.
    ''' </summary>
    Public Class ContactNumber
        Public ContactID As String
        Public TelephoneType As String
        Public TelephoneNumber As String
    End Class

    Public Class ContactEmail
        Public ContactID As String
        Public Address As String
        Public Type As String
    End Class

    ''' <summary>
    ''' The medical classes from here to DietaryRequirements each key on a PersonID string, and
    ''' among them MedicalCondition alone also carries a MISID.
    ''' </summary>
    Public Class MedicalCondition
        Public MISID As String
        Public PersonID As String
        Public ConditionName As String
        Public Description As String
    End Class

    ''' <summary>
    ''' LastModifiedDate is a plain DateTime, so a note never given a date reads as 1 January 0001
    ''' rather than Nothing.
    ''' </summary>
    Public Class MedicalNote
        Public PersonID As String
        Public Summary As String
        Public Note As String
        Public LastModifiedDate As DateTime
        Public Status As String
    End Class

    Public Class MedicalEvent
        Public PersonID As String
        Public Type As String
        Public Description As String
        Public EventDate As DateTime
    End Class

    ''' <summary>
    ''' The address is split into HouseNo, Street, Town and Postcode strings. Each instance holds
    ''' one PersonID, so one practice shared by two people takes two instances.
    ''' </summary>
    Public Class MedicalPractice
        Public PersonID As String
        Public Name As String
        Public Type As String
        Public HouseNo As String
        Public Street As String
        Public Town As String
        Public Postcode As String
        Public TelephoneNo As String
    End Class

    Public Class DietaryRequirements
        Public PersonID As String
        Public DietaryID As String
        Public Description As String
        Public Notes As String
    End Class

    ''' <summary>
    ''' Both contact lists are Nothing on a new object, so code that adds numbers or addresses must
    ''' create the lists first. Priority is a plain Integer starting at 0. The two enum fields also
    ''' start at 0, which is No for both, not Unknown.
    ''' </summary>
    Public Class EmergencyContact
        Public PersonID As String
        Public ContactID As String
        Public Title As String
        Public ContactName As String
        ''' <summary>
        ''' The Structures. prefix names the enum type explicitly where the field beside it has the
        ''' same name as the type.
        ''' </summary>
        Public ParentalResponsibility As Structures.ParentalResponsibility
        Public Relationship As String
        Public Priority As Integer
        Public TelephoneNumber As List(Of ContactNumber)
        Public EmailAddress As List(Of ContactEmail)
        Public CourtOrder As Structures.CourtOrder
    End Class

    ''' <summary>
    ''' CompanyID and EventID are nullable Guids, so Nothing means none, whereas Expected is a plain
    ''' DateTime and cannot mark absence the same way. SystemID is a string, unlike those two ids.
    ''' </summary>
    Public Class VisitorQuickPick
        Public Name As String
        Public IsVisitor As Boolean
        Public SystemID As String
        Public CompanyID As Guid?
        Public EventID As Guid?
        Public LastActivity As String
        Public Expected As DateTime
        Public AllowVisitorMemory As Boolean
    End Class

    ''' <summary>
    ''' MinsLate is a String here but an Integer on PupilEvent and ClassMarkSessionMark, so copying
    ''' between them needs a conversion, for example "5" to 5, which fails on non-numeric text.
    ''' </summary>
    Public Class LessonMark
        Public PupilID As String
        Public EventInstanceID As String
        Public AttendanceMark As String
        Public MinsLate As String
        Public Comment As String
    End Class

    ''' <summary>
    ''' WidgetGrid is typed Object, so any value fits and a reader must cast it to its runtime type
    ''' before use; WidgetData is a DataTable.
    ''' </summary>
    Public Class WidgetDataReturn
        Public WidgetData As DataTable
        Public WidgetGrid As Object
    End Class

    Public Class MISImageKeypair
        Public PersonID As String
        Public Base64Image As String
    End Class

    ''' <summary>
    ''' SortKey is an Integer and Col an Object, so a list of these can be ordered by SortKey while
    ''' Col carries whatever value the caller attached, cast back on use.
    ''' </summary>
    Public Class NorleTraGridSort
        Public SortKey As Integer
        Public Col As Object
    End Class

    ''' <summary>
    ''' Bundles one BasicVisitorDetails with its activity rows, question answers and picture.
    ''' ExtendedPrebookDetails has the same three companion fields around a BasicPreBookedDetails,
    ''' so code that handles the companions can treat both alike. All four fields are Nothing until
    ''' set.
    ''' </summary>
    Public Class ExtendedVisitorDetails
        Public BasicDetails As BasicVisitorDetails
        Public ActivityDetails As List(Of VisitorActivity)
        Public QuestionAnswers As List(Of CustomAnswers)
        Public Picture As VisitorImage
    End Class

    ''' <summary>
    ''' Nothing here keeps DateFrom at or before DateTo; both are plain DateTimes defaulting to 1
    ''' January 0001.
    ''' </summary>
    Public Class NorleTraDateRange
        Public DateFrom As DateTime
        Public DateTo As DateTime
    End Class

    ''' <summary>
    ''' The only primary-key tag here is on the Integer ActivityID, while the visitor it belongs to
    ''' is a Guid-tagged string; the field Time goes with the column name ActivityTime.
    ''' </summary>
    Public Class VisitorActivity
        <DatabasePrimaryKey> Public ActivityID As Integer
        <DisplayType(GetType(String)), DatabaseFieldType(DbType.Guid)> Public VisitorID As String
        Public Location As String
        Public ActivityType As String
        <DatabaseFieldName("ActivityTime")> Public Time As DateTime
        Public Site As String
        Public Duration As Integer
        Public Recognised As Boolean
        <DisplayType(GetType(String)), DatabaseFieldType(DbType.Guid)> Public VisitorRecognisedId As String
        Public RecognisedConfidence As Integer
        Public TimeToSignIn As Integer
        Public TimeToSignOut As Integer
    End Class

    ''' <summary>
    ''' QuestionID is an Integer, as on CustomAnswers, but QuestionFilter.QuestionID is a String, so
    ''' matching a filter to a question needs a conversion, for example "12" to 12. QuestionAnswers
    ''' and QuickLinks are single strings, so any list inside them is encoded by whoever fills them.
    ''' </summary>
    Public Class CustomQuestions
        Public QuestionID As Integer
        Public QuestionName As String
        Public QuestionText As String
        Public QuestionType As String
        Public Required As Boolean
        Public QuestionAnswers As String
        Public QuickLinks As String
        Public ActiveForVisitors As Boolean
        Public QuestionInOut As String
        ''' <summary>
        ''' TimeFrom and TimeTo are DateTimes tagged DbType.Time, a type holding only a time of day,
        ''' so under that tag the date part of each value carries nothing.
        ''' </summary>
        <DatabaseFieldType(DbType.Time)> Public TimeFrom As DateTime
        <DatabaseFieldType(DbType.Time)> Public TimeTo As DateTime
        Public Retired As Boolean
        Public LimitOncePerDay As Boolean
    End Class

    ''' <summary>
    ''' Carries QuestionName and QuestionText as well as QuestionID, so an answer can be shown
    ''' without looking up its CustomQuestions entry; AnswerGiven is always a string, whatever the
    ''' question type.
    ''' </summary>
    Public Class CustomAnswers
        <DatabasePrimaryKey> Public AnswerID As Integer
        <DatabaseFieldType(DbType.Guid), DisplayType(GetType(String))> Public PersonID As String
        Public QuestionID As Integer
        Public QuestionName As String
        Public QuestionText As String
        Public AnswerGiven As String
    End Class

    Public Class CustomQA
        Public QuestionText As String
        Public AnswerText As String
    End Class

    ''' <summary>
    ''' Image and Thumbnail are both strings rather than Drawing.Image objects;
    ''' getVisitorPhotosRequest has an IncludeThumbnails flag alongside its list of ids.
    ''' </summary>
    Public Class VisitorImage
        Public VisitorID As String
        Public Image As String
        Public Thumbnail As String
        Public SendToAnywhere As Boolean
    End Class

    Public Class VisitorSignature
        Public VisitorID As String
        Public Signature As String
    End Class

    Public Class VisitorComment
        Public VisitorID As String
        Public Comment As String
    End Class

    ''' <summary>
    ''' All three time fields are plain Dates, so a default structure has each at 1 January 0001
    ''' 00:00, which cannot be told apart from a real value at that moment.
    ''' </summary>
    Public Structure CRVisitorDetails
        Dim VisitorID As String
        Dim VisitorName As String
        Dim CompanyName As String
        Dim Visiting As String
        Dim VehicleReg As String
        Dim DateSignedIn As Date
        Dim TimeSignedIn As Date
        Dim TimeSignedOut As Date
    End Structure

    ''' <summary>
    ''' Has the same thirty fields, with the same names and types, as the SCRInfo class further
    ''' down, so a field-by-field copy converts one to the other; being a structure, assignment
    ''' copies every field.
    ''' </summary>
    Public Structure CRSCRInfo
        Dim CRBID As String
        Dim FirstName As String
        Dim MiddleName As String
        Dim Surname As String
        Dim DOB As DateTime
        Dim Gender As String
        Dim VisitorType As String
        Dim CRBNumber As String
        Dim CRBIssueDate As Date
        Dim RequiresBadge As Boolean
        Dim Notes As String
        Dim CarReg As String
        Dim Company As String
        Dim BadgeType As String
        Dim HouseNameNumber As String
        Dim Address As String
        Dim PostCode As String
        Dim County As String
        Dim CRBChecked As Boolean
        Dim DateTimeChecked As Date
        Dim List99Checked As Boolean
        Dim QualificationsChecked As Boolean
        Dim TimeCardRequired As Boolean
        Dim CheckedBy As String
        Dim MemberOfStaff As Boolean
        Dim EnableRecord As Boolean
        Dim SITEName As String
        Dim MISID As String
        Dim EMailAddress As String
        Dim MobileNumber As String
    End Structure

    ''' <summary>
    ''' SetSetting and Settings hold a bare name-value pair, while UserSettings adds a UserID Guid
    ''' to tie a pair to one user; Settings names its key SettingKey rather than SettingName.
    ''' </summary>
    Public Class SetSetting
        Public settingName As String
        Public settingValue As String
    End Class

    Public Class UserSettings
        Public SettingName As String
        Public UserID As Guid
        Public SettingValue As String
    End Class

    ''' <summary>
    ''' Every field except EventDate is a string, Points included. CMBehaviourInfo holds Points,
    ''' StaffID and StudentID as Integers, so moving between the two needs conversions that fail on
    ''' non-numeric text.
    ''' </summary>
    Public Class NegativeBehaviourItem
        Public Comment As String
        Public EventDate As Date
        Public EventLocation As String
        Public NegativeOutcome As String
        Public NegativeType As String
        Public Points As String
        Public StaffID As String
        Public Status As String
        Public StudentID As String
        Public Subject As String
    End Class

    ''' <summary>
    ''' Has the same eight fields with the same types as CMAchievementInfo, in a different order, so
    ''' values copy across by name. Points is an Integer here, unlike the string Points on
    ''' NegativeBehaviourItem.
    ''' </summary>
    Public Class AchivementInfo
        Public StudentID As String
        Public StaffID As String
        Public BehaviourType As String
        Public Subject As String
        Public Comment As String
        Public Points As Integer
        Public EventDate As Date
        Public PositiveOutcome As String

    End Class

    ''' <summary>
    ''' No criterion is nullable, so unset strings are Nothing and unset dates sit at 1 January
    ''' 0001, values a consumer has to recognise as unset. CustomQuestions is Nothing until a list
    ''' is assigned.
    ''' </summary>
    Public Class VisitorFilter
        Public DateTimeFrom As Date
        Public DateTimeTo As Date
        Public Name As String
        Public Company As String
        Public Visiting As String
        Public VehicleReg As String
        Public EventID As String
        Public AttendeeID As String
        Public Comments As String
        Public CustomQuestions As List(Of QuestionFilter)
    End Class

    ''' <summary>
    ''' FirstSignInEvent and LastSignOutEvent are strings rather than dates, so sorting by them is
    ''' textual unless they are parsed, and Picture is a string as well.
    ''' </summary>
    Public Class FullVisitorDetails
        Public ID As String
        Public Name As String
        Public Source As String
        Public Company As String
        Public Visiting As String
        Public VehicleReg As String
        Public CurrentStatus As String
        Public FirstSignInEvent As String
        Public LastSignOutEvent As String
        Public TimeToSignIn As Integer
        Public TimeToSignOut As Integer
        Public VisitingAutoSelected As Boolean
        Public LastActivity As String
        Public EventName As String
        Public Picture As String
        Public CompanyVisiting As String
    End Class

    Public Class QuestionFilter
        Public QuestionID As String
        Public Filter As String
    End Class

    ''' <summary>
    ''' StartDate and EndDate go with the column names ScanStartDate and ScanEndDate. SystemID is a
    ''' Guid-tagged string while SatelliteID is a nullable Guid, so the two ids are held in
    ''' different forms.
    ''' </summary>
    Public Class ScanInfo
        Public ScanID As String
        Public ScanType As String
        <DatabaseFieldType(DbType.Guid), DisplayType(GetType(String))> Public SystemID As String
        <DatabaseFieldName("ScanStartDate")> Public StartDate As Date
        <DatabaseFieldName("ScanEndDate")> Public EndDate As Date
        Public TrustID As String
        Public SatelliteID As Guid?
    End Class

    ''' <summary>
    ''' MacAddress is free text with no format enforced here; LastSeen is a plain DateTime
    ''' defaulting to 1 January 0001.
    ''' </summary>
    Public Class QuickScan
        Public MacAddress As String
        Public LocID As String
        Public LastSeen As DateTime
        Public Licence As Boolean
    End Class

    ''' <summary>
    ''' EntityOp and EntityValue are strings and EntityIndex an Integer, so the operator is text
    ''' chosen by the caller and the value is converted by whatever reads it.
    ''' </summary>
    Public Class Queries
        Public EntityName As String
        Public EntityIndex As Integer
        Public EntityOp As String
        Public EntityValue As String
    End Class

   

    Public Class Watch
        Public WatchID As Integer
        Public Watcher As String
        Public Target As String
        Public TargetType As String
    End Class

    ''' <summary>
    ''' The initializer runs each time an instance is constructed, so DetermineRecordState starts at
    ''' ForceToDisabled, 1. Both employment dates are nullable, with Nothing meaning no date.
    ''' </summary>
    Public Class StaffContractDetails
        Public ContractId as string
        Public DetermineRecordState As Structures.SetStaffRecordState = SetStaffRecordState.ForceToDisabled
        Public EmploymentStartDate As Date?
        Public EmploymentEndDate As Date?
    End Class


    ''' <summary>
    ''' With no initializer, DetermineRecordState starts at 0, ForceToEnabled, the opposite default
    ''' to StaffContractDetails. Both enrolment dates are nullable, with Nothing meaning no date.
    ''' </summary>
    Public Class PupilEnrolmentDetails
        Public DetermineRecordState As Structures.SetPupilRecordState
        Public EnrolmentStartDate As Date?
        Public EnrolmentEndDate As Date?
    End Class


    ''' <summary>
    ''' Tagged with the table name DBS. CarReg goes with VehicleReg, Image with DBSImage,
    ''' LastActivity with LastActivityType, LastActivityDate with LastActivityDateTime and
    ''' LastEventLocation with LastActivityLocation. StaffPosition and CompanyId repeat their own
    ''' names in the tag, CompanyId differing only in letter case.
    ''' </summary>
    <DatabaseTableName("DBS")>
    Public Class DBSRecord

        <DisplayType(GetType(String)), DatabaseFieldType(DbType.Guid), DatabasePrimaryKey> Public ID As String
        Public FirstName As String
        Public MiddleName As String
        Public Surname As String
        Public Title As String
        Public DOB As Date
        ''' <summary>
        ''' A list of contract entries, each with its own record-state choice and dates; it is
        ''' Nothing until assigned and, unlike EnrolmentDetails on PupilRecord, carries no
        ''' NonPersistent tag.
        ''' </summary>
        Public EmploymentContract As List(Of StaffContractDetails)
        Public Gender As String
        Public VisitorType As String
        <DatabaseFieldName("StaffPosition")> Public StaffPosition As String
        ''' <summary>
        ''' CRBNumber, HasPhoto, CRBCheckLastRequest and SatelliteName are the four fields in this
        ''' class tagged NonPersistent.
        ''' </summary>
        <NonPersistent> Public CRBNumber As String
        Public RequiresBadge As Boolean
        Public RequiresDayBadge As Boolean
        Public Notes As String
        <DatabaseFieldName("VehicleReg")> Public CarReg As String
        Public Company As String
        ''' <summary>
        ''' An Integer here but a String on ExtendedPersonnelActions, PersonnelTimeOnSite, SCRInfo
        ''' and CRSCRInfo, so copying across needs a conversion, for example "3" to 3, which fails
        ''' on non-numeric text.
        ''' </summary>
        Public BadgeType As Integer
        Public HouseNameNumber As String
        Public Address As String
        Public PostCode As String
        Public County As String
        Public TimeCardRequired As Boolean
        Public MemberOfStaff As Boolean
        Public EnableRecord As Boolean
        Public ApiUser As Boolean
        Public EvacuationGroup As String
        Public EmailAddress As String
        Public MobileNumber As String
        Public PersonID As String
        <DatabaseFieldName("DBSImage")> Public Image As String
        Public MISID As String
        Public SiteId As String
        Public TakePhotoOnSignIn As Boolean
        Public UpdateCodeOnSignIn As Boolean
        Public ManualImportID As String
        <NonPersistent> Public HasPhoto As Boolean
        <DatabaseFieldName("LastActivityType")> Public LastActivity As String
        ''' <summary>
        ''' A plain Date, 1 January 0001 for a person with no activity; DBSExtendedRecord repeats
        ''' LastActivity and LastActivityDate beside its BasicDetails.
        ''' </summary>
        <DatabaseFieldName("LastActivityDateTime")> Public LastActivityDate As Date
        Public TrustID As String
        Public ADUserName As String
        Public CalculatedADUserName As String
        <NonPersistent> Public CRBCheckLastRequest As Date?
        Public Department As String
        Public Active As Boolean
        Public Resident As Boolean
        Public LastDisabledBy As String
        Public LastDisabledReason As String
        Public CreatedDate As DateTime
        Public LastUpdated As DateTime
        ''' <summary>
        ''' DisabledDate is a plain DateTime, so a record never disabled reads as 1 January 0001,
        ''' whereas StartDate just below is nullable and can be Nothing.
        ''' </summary>
        Public DisabledDate As DateTime
        <DatabaseFieldName("LastActivityLocation")> Public LastEventLocation As String
        Public StartDate As Date?
        ''' <summary>
        ''' LineManager is a Guid-tagged string here, while Department.LineManager is an untagged
        ''' String.
        ''' </summary>
        <DisplayType(GetType(String)), DatabaseFieldType(DbType.Guid)> Public LineManager As String
        <NonPersistent> Public SatelliteName As String
        Public SatelliteID As Guid?
        Public SyncToAll As Boolean
        Public SyncToCentral As Boolean
        Public HideFromScreen As Boolean
        <DatabaseFieldName("CompanyID")> Public CompanyId as Guid?
        Public DoorAccessID As String
        Public RequiresAuthorisation As Boolean
    End Class

    ''' <summary>
    ''' CheckID is an Integer here but a String on Check, so comparing the two needs a conversion.
    ''' RequestDate, DateChecked and Expires are plain Dates, so a check not yet done still holds 1
    ''' January 0001 in DateChecked rather than Nothing.
    ''' </summary>
    Public Class DBSChecks
        Public CheckID As Integer
        <DisplayType(GetType(String)), DatabaseFieldType(DbType.Guid)> Public DBSID As String
        Public CheckType As String
        Public RequestDate As Date
        Public DateChecked As Date
        Public ReferenceNumber As String
        Public DocumentNumber As String
        Public CheckedBy As String
        Public Notes As String
        Public MISID As String
        Public Expires As Date
        Public RecheckPending As Boolean
    End Class

    ''' <summary>
    ''' Flattens one person and one check into a single row. The fields from CheckID to
    ''' RecheckPending match DBSChecks, while the person fields echo DBSRecord under some other
    ''' names, such as Position and StaffMember, and LastActivity is a Date here but a String on
    ''' DBSRecord. CalculatedExpiry through WarningMessage are plain fields; nothing in this class
    ''' computes them.
    ''' </summary>
    Public Class IndividualCheck
        Public DBSID As String
        Public FirstName As String
        Public Surname As String
        Public Position As String
        Public DOB As Date
        Public StaffMember As Boolean
        Public EMail As String
        Public LastActivity As Date
        Public LastActivityType As String
        Public Enabled As Boolean
        Public LastDisabledBy As String
        Public LastDisabledReason As String
        Public DisabledDate As Date
        Public CheckID As Integer
        Public CheckType As String
        Public RequestDate As Date
        Public DateChecked As Date
        Public ReferenceNumber As String
        Public DocumentNumber As String
        Public CheckedBy As String
        Public Notes As String
        Public MISID As String
        Public Expires As Date
        Public RecheckPending As Boolean
        Public CalculatedExpiry As Date
        Public ExpiryReason As String
        Public IsExpired As Boolean
        Public CheckOwnersEMail As String
        Public InDangerOfExpiry As Boolean
        Public WarningMessage As String

    End Class

    ''' <summary>
    ''' The three DaysToExpiry fields are separate Integer counts, 0 when unset, and nothing here
    ''' picks which one applies. TotalChecks through ChecksInDanger are counters held on the object,
    ''' not computed here from DBSChecks rows. TileBack holds a Drawing.Bitmap, which implements
    ''' IDisposable.
    ''' </summary>
    Public Class Check
        Public CheckID As String
        Public CheckName As String
        Public Description As String
        Public AverageCompletionTime As Integer   'Number of days
        Public DaysToExpiryFromIssue As Integer
        Public DaysToExpiryFromCheck As Integer
        Public DaysToExpiryFromAbsent As Integer
        Public RequiredByAllStaff As Boolean
        Public RequiredByAllNonStaff As Boolean
        Public DisableExpiredRecords As Boolean
        Public SafeguardingIssue As Boolean
        Public ResponsibleStaffMember As String
        Public NotifyOwner As Boolean  'Remind owner when expiry dates close to expiring
        Public NotifyAffectedPerson As Boolean
        Public TotalChecks As Integer
        Public Missingchecks As Integer
        Public ExpiredChecks As Integer
        Public RecentlyDisabledChecks As Integer
        Public ChecksExpiringSoon As Integer
        Public ChecksInDanger As Integer
        Public TileBack As Drawing.Bitmap
    End Class

    Public Class DBSAvailableCustomField
        Public ID As Integer
        Public CustomFieldName As String
    End Class

    ''' <summary>
    ''' Tagged with the table name DBSCustomFields; each instance pairs one DBSID, tagged ListIndex
    ''' as well as Guid, with one field name and value. CustomFieldName matches the name held on
    ''' DBSAvailableCustomField, and Value is always a string.
    ''' </summary>
    <DatabaseTableName("DBSCustomFields")>
    Public Class DBSCustomField
        Public ID As Integer
        <DisplayType(GetType(String)), DatabaseFieldType(DbType.Guid), ListIndex> Public DBSID As String
        Public CustomFieldName As String
        Public Value As String
    End Class

    ''' <summary>
    ''' LastActivity and LastActivityDate repeat fields DBSRecord already has, so this wrapper and
    ''' its BasicDetails can hold different values unless whoever fills them keeps them equal. The
    ''' lists and UserInfo are Nothing until assigned.
    ''' </summary>
    Public Class DBSExtendedRecord
        Public BasicDetails As DBSRecord
        Public ScanID As String
        Public DBSChecks As List(Of DBSChecks)
        Public CustomFields As List(Of DBSCustomField)
        Public UserInfo As NorleTraUser
        Public LastActivity As String
        Public LastActivityDate As Date
    End Class

    ''' <summary>
    ''' Tagged with the table name DBSEvents, with the Integer EventID tagged as primary key and
    ''' DBSID a Guid-tagged string. Site goes with SiteID and Loc with LocID, and Site and Duration
    ''' are tagged NonNullable. SatelliteLocation is tagged NonPersistent yet names the column
    ''' SatelliteName, the name SatelliteInfo.Name goes with.
    ''' </summary>
    <DatabaseTableName("DBSEvents")>
    Public Class DBSEvent
        <DisplayType(GetType(String)), DatabaseFieldType(DbType.Guid)> Public DBSID As String
        <DatabasePrimaryKey> Public EventID As Integer
        Public EventDateTime As DateTime
        Public EventType As String
        <DisplayType(GetType(String)), DatabaseFieldType(DbType.Guid)> Public ClubID As String
        Public Reason As String
        Public CustomQuestion As String
        Public CustomAnswer As String
        <DatabaseFieldName("SiteID"), NonNullable> Public Site As String
        <DatabaseFieldName("LocID")> Public Loc As String
        Public DBSImage As String
        <NonNullable> Public Duration As Integer
        <DatabaseFieldType(DbType.Guid), DisplayType(GetType(String))> Public GroupID As String
        Public LocalDBEventID As Integer
        Public SatelliteID As Guid?
        <DatabaseFieldName("SatelliteName"), NonPersistent> Public SatelliteLocation As String
        Public IdentityValidated As Boolean
    End Class

    ''' <summary>
    ''' Carries a list of events for one person, Nothing until assigned, whereas SyncMessageJob
    ''' carries a single DBSEvent.
    ''' </summary>
    Public Class DBSActivity
        Public BasicDetails As DBSRecord
        Public Events As List(Of DBSEvent)
    End Class

    ''' <summary>
    ''' Flattens DBSRecord fields and one DBSEvent's fields into one row. LocID is an Integer here
    ''' while DBSEvent.Loc is a String, and BadgeType is a String while DBSRecord.BadgeType is an
    ''' Integer, so both need conversion when copied. ClubID is the only field here with type tags.
    ''' </summary>
    Public Class ExtendedPersonnelActions
        Public ID As String
        Public FirstName As String
        Public MiddleName As String
        Public Surname As String
        Public Title As String
        Public DOB As Date
        Public Gender As String
        Public VisitorType As String
        Public StaffPosition As String
        Public CRBNumber As String
        Public RequiresBadge As Boolean
        Public RequiresDayBadge As Boolean
        Public Notes As String
        Public CarReg As String
        Public Company As String
        Public BadgeType As String
        Public HouseNameNumber As String
        Public Address As String
        Public PostCode As String
        Public County As String
        Public TimeCardRequired As Boolean
        Public MemberOfStaff As Boolean
        Public EnableRecord As Boolean
        Public ApiUser As Boolean
        Public EvacuationGroup As String
        Public EmailAddress As String
        Public MobileNumber As String
        Public ScanID As String
        Public EventDateTime As Date
        Public EventType As String
        Public Reason As String
        Public CustomQuestion As String
        Public CustomAnswer As String
        Public SiteID As String
        Public LocID As Integer
        Public Duration As Integer
        Public GroupID As String
        <DisplayType(GetType(String)), DatabaseFieldType(DbType.Guid)> Public ClubID As String
        Public TrustID As String
        Public Department As String
        Public Resident As Boolean
        Public LastDisabledBy As String
        Public LastDisabledReason As String
        Public DisabledDate As DateTime
        Public LastEventLocation As String
    End Class

    ''' <summary>
    ''' Person fields follow the names and types of ExtendedPersonnelActions, without Title or
    ''' RequiresDayBadge, and end with one ActivityDate and an Integer TimeOnSite.
    ''' </summary>
    Public Class PersonnelTimeOnSite
        Public ID As String
        Public FirstName As String
        Public MiddleName As String
        Public Surname As String
        Public DOB As Date
        Public Gender As String
        Public VisitorType As String
        Public StaffPosition As String
        Public CRBNumber As String
        Public RequiresBadge As Boolean
        Public Notes As String
        Public CarReg As String
        Public Company As String
        Public BadgeType As String
        Public HouseNameNumber As String
        Public Address As String
        Public PostCode As String
        Public County As String
        Public TimeCardRequired As Boolean
        Public MemberOfStaff As Boolean
        Public EnableRecord As Boolean
        Public ApiUser As Boolean
        Public EvacuationGroup As String
        Public EmailAddress As String
        Public MobileNumber As String
        Public TrustID As String
        Public ActivityDate As Date
        Public TimeOnSite As Integer
    End Class

    ''' <summary>
    ''' Tagged with the table name Pupils. FirstName goes with Forename and DateOfBirth with DOB,
    ''' while the three last-activity fields go with EventType, EventDateTime and EventLocation, the
    ''' first two being names PupilEvent uses for its own fields.
    ''' </summary>
    <DatabaseTableName("Pupils")>
    Public Class PupilRecord
        ''' <summary>
        ''' PupilID is a Guid-tagged string with no primary-key tag, and UPN, PersonID and
        ''' AdmissionsNumber sit beside it as untagged strings, so a pupil carries several
        ''' identifiers at once.
        ''' </summary>
        <DisplayType(GetType(String)), DatabaseFieldType(DbType.Guid)> Public PupilID As String
        Public UPN As String
        <DatabaseFieldName("Forename")> Public FirstName As String
        Public Surname As String
        Public Form As String
        Public Year As String
        Public FormID As String
        Public YearID As String
        Public House As String
        <DatabaseFieldName("DOB")> Public DateOfBirth As Date
        Public PersonID As String
        Public AdmissionsNumber As String
        Public RecordEnabled As Boolean
        Public SiteId As String
        Public UpdateCodeOnSignin As Boolean
        ''' <summary>
        ''' PreferredFirstname and PreferredSurname are tagged NonNullable, unlike FirstName and
        ''' Surname.
        ''' </summary>
        <NonNullable> Public PreferredFirstname As String
        <NonNullable> Public PreferredSurname As String
        ''' <summary>
        ''' Tagged NonPersistent and Nothing until assigned; its entries carry the record-state
        ''' choice and enrolment dates.
        ''' </summary>
        <NonPersistent> Public EnrolmentDetails As List(Of PupilEnrolmentDetails)
        Public ExcludeFromFrontScreen As Boolean
        <DatabaseFieldName("EventType")> Public LastActivity As String
        <DatabaseFieldName("EventDateTime")> Public LastActivityDate As Date
        <DatabaseFieldName("EventLocation")> Public LastActivityLocation As String
        Public BaseGroupID As String
        Public TrustID As String
        Public Resident As Boolean
        ''' <summary>
        ''' Seven per-weekday strings, Monday to Sunday. Code picking one by date has to map
        ''' DayOfWeek itself, where .NET numbers Sunday 0 and Saturday 6.
        ''' </summary>
        Public MondayDM As String
        Public TuesdayDM As String
        Public WednesdayDM As String
        Public ThursdayDM As String
        Public FridayDM As String
        Public SaturdayDM As String
        Public SundayDM As String

    End Class


    Public Class DMMealType
        Public DMCode As String
        Public DMDescription As String
    End Class

    Public Class Guide
        Public ID As String
        Public Name As String
        Public Description As String
        Public Type As String
        Public Tags As String
        Public LastUpdateBy As String
        Public LastUpdate As Date
        Public Status As String
        Public PDFName As String
        Public VideoPath As String
        Public Style As String

    End Class


    Public Class Lic
        Public ID As String
        Public LicenceDescription As String
        Public ExpiryDate As Date
        Public Quantity As Integer
        Public AnywhereID As String
    End Class

    ''' <summary>
    ''' Pupil fields plus five Integer tallies, 0 when unset; TotalMinsLate is held as its own
    ''' field, not derived here from the other counts. PupilID has a String display type but no Guid
    ''' tag.
    ''' </summary>
    Public Class PupilMetrics
        <DisplayType(GetType(String))> Public PupilID As String
        Public UPN As String
        Public FirstName As String
        Public Surname As String
        Public Form As String
        Public Year As String
        Public House As String
        Public DateOfBirth As Date
        Public PersonID As String
        Public AdmissionsNumber As String
        Public RecordEnabled As Boolean
        Public SiteId As String
        Public UpdateCodeOnSignin As Boolean
        Public PreferredFirstname As String
        Public PreferredSurname As String
        Public ExcludeFromFrontScreen As Boolean
        Public LastActivity As String
        Public LastActivityDate As Date
        Public BaseGroupID As String
        Public LateArrivals As Integer
        Public EarlyLeaves As Integer
        Public ClubAttendances As Integer
        Public GroupAttendances As Integer
        Public TotalMinsLate As Integer
    End Class

    ''' <summary>
    ''' Tagged with the table name PupilEvent, with the Integer EventID tagged as primary key and
    ''' PupilID a Guid-tagged string. Mark, MarkWritten, IgnoreMark, AutoWriteMark and MarkDateTime
    ''' sit together, with MISResponse and MISFailed, so one row holds both the event and the state
    ''' of its mark. Selected is the only field here tagged NonPersistent.
    ''' </summary>
    <DatabaseTableName("PupilEvent")>
    Public Class PupilEvent
        <DisplayType(GetType(String)), DatabaseFieldType(DbType.Guid)> Public PupilID As String
        <DatabasePrimaryKey> Public EventID As Integer
        Public EventDateTime As DateTime
        Public EventType As String
        Public Reason As String
        Public CustomQuestion As String
        Public CustomAnswer As String
        Public Mark As String
        Public Comment As String
        Public MinsLate As Integer
        Public MarkWritten As Boolean
        Public Session As String
        Public IgnoreMark As Boolean
        Public AutoWriteMark As Boolean
        Public MarkDateTime As Date
        Public UserID As String
        <DisplayType(GetType(String)), DatabaseFieldType(DbType.Guid)> Public GroupTrackingID As String
        Public LocID As String
        Public SiteID As String
        Public IncidentID As String
        Public PupilImage As String
        Public Duration As Integer
        <DisplayType(GetType(String)), DatabaseFieldType(DbType.Guid)> Public ClubID As String
        ''' <summary>
        ''' GroupActivityId is an untagged String here, while ExtendedPupil.GroupActivityID carries
        ''' Guid and String type tags.
        ''' </summary>
        Public GroupActivityId As String
        Public IdentityValidated As Boolean
        <NonPersistent> Public Selected As Boolean
        Public Exception As Boolean
        Public MISResponse As String
        Public MISFailed As Boolean
    End Class

    ''' <summary>
    ''' Flattens a PupilRecord and one PupilEvent into one row and adds Status and DinnerCode, which
    ''' neither source has. Most names match the two sources, but there are no column-name tags
    ''' here, so FirstName, for instance, carries no link to Forename. MISJob.SessionMarks is a list
    ''' of this type.
    ''' </summary>
    Public Class ExtendedPupil
        <DisplayType(GetType(String))> Public PupilID As String
        Public UPN As String
        Public FirstName As String
        Public Surname As String
        Public Form As String
        Public Year As String
        Public House As String
        Public DateOfBirth As Date
        Public PersonID As String
        Public AdmissionsNumber As String
        Public RecordEnabled As Boolean
        Public SiteId As String
        Public UpdateCodeOnSignin As Boolean
        Public PreferredFirstname As String
        Public PreferredSurname As String
        <NonPersistent> Public EnrolmentDetails As List(Of PupilEnrolmentDetails)
        Public ExcludeFromFrontScreen As Boolean
        Public LastActivity As String
        Public LastActivityDate As Date
        Public BaseGroupID As String
        Public Resident As Boolean
        Public MondayDM As String
        Public TuesdayDM As String
        Public WednesdayDM As String
        Public ThursdayDM As String
        Public FridayDM As String
        Public SaturdayDM As String
        Public SundayDM As String
        Public EventID As Integer
        Public EventDateTime As DateTime
        Public EventType As String
        Public Reason As String
        Public CustomQuestion As String
        Public CustomAnswer As String
        Public Mark As String
        Public Comment As String
        Public MinsLate As Integer
        Public MarkWritten As Boolean
        Public Session As String
        Public IgnoreMark As Boolean
        Public AutoWriteMark As Boolean
        Public MarkDateTime As Date
        Public UserID As String
        <DisplayType(GetType(String)), DatabaseFieldType(DbType.Guid)> Public GroupTrackingID As String
        Public LocID As String
        Public IncidentID As String
        Public PupilImage As String
        Public Status As String
        Public DinnerCode As String
        <DisplayType(GetType(String)), DatabaseFieldType(DbType.Guid)> Public ClubID As String
        <DisplayType(GetType(String)), DatabaseFieldType(DbType.Guid)> Public GroupActivityID As String
        Public IdentityValidated As Boolean
        ''' <summary>
        ''' Selected has no NonPersistent tag here, unlike the field of the same name on PupilEvent.
        ''' </summary>
        Public Selected As Boolean
        Public Exception As Boolean
        Public MISResponse As String
        Public MISFailed As Boolean
    End Class

    ''' <summary>
    ''' IncidentID is a Guid-tagged string and IncidentDatetime goes with IncidentDateTime,
    ''' differing only in letter case. The Booleans are independent fields, so nothing here stops
    ''' both ParentGuardianContacted and GuardianCouldNotBeContacted being True.
    ''' </summary>
    Public Class Incident
        <DisplayType(GetType(String)), DatabaseFieldType(DbType.Guid)> Public IncidentID As String
        Public PersonType As String
        Public PersonID As String
        <DatabaseFieldName("IncidentDateTime")> Public IncidentDatetime As DateTime
        Public IncidentType As String
        Public ContactName As String
        Public IncidentLocation As String
        Public FirstAidRequired As Boolean
        Public FirstAidAdministeredBy As String
        Public WitnessedBy As String
        Public CompletedBy As String
        Public Comments As String
        Public PrivateComments As String
        Public ParentGuardianContacted As Boolean
        Public ParentGuardianName As String
        Public GuardianCouldNotBeContacted As Boolean
        Public RemainedOnSite As Boolean
        Public CollectedFromSite As Boolean
        Public RequiredMedicalAttention As Boolean
        Public SiteID As String
        Public ScanCode As String
        Public RequiresScanCode As Boolean
    End Class

    Public Class PupilGroup
        Public GroupID As String
        Public GroupName As String
        Public GroupDesc As String
        Public Enabled As Boolean
    End Class

    ''' <summary>
    ''' Each entry holds one GroupID and one PupilID, so a pupil in three groups takes three
    ''' entries, and nothing here stops a repeated pair.
    ''' </summary>
    Public Class PupilGroupMember
        Public GroupID As String
        Public PupilID As String
    End Class


    Public Class MedConditions
        Public ConditionID As String
        Public Shortcode As String
        Public Description As String
    End Class

    ''' <summary>
    ''' Each entry links one pupil to one condition from MedConditions by string id, with ReceivedOn
    ''' a plain Date defaulting to 1 January 0001.
    ''' </summary>
    Public Class PupilMedConditions
        Public PupilID As String
        Public ConditionID As String
        Public ReceivedOn As Date
    End Class

    ''' <summary>
    ''' Latitude and Longitude are Doubles and DriveTime an Integer; MapImage is a string, not an
    ''' image object.
    ''' </summary>
    Public Class Destination
        Public DestinationID As String
        Public DestinationName As String
        Public DestinationDescription As String
        Public MapImage As String
        Public DriveTime As Integer
        Public Latitude As Double
        Public Longitude As Double
        Public SiteID As String
        Public Enabled As Boolean
    End Class

    ''' <summary>
    ''' DateOut and DateIn are plain DateTimes, while EndDate is nullable, so of the three only
    ''' EndDate can say not set with Nothing.
    ''' </summary>
    Public Class GroupTrackingActivity
        Public ActivityID As String
        Public GroupID As String
        Public DestinationID As String
        Public PersonnelID As String
        Public DateOut As DateTime
        Public DateIn As DateTime
        Public EndDate As Date?
    End Class

    ''' <summary>
    ''' PupilsSignedOut and PupilsSignedIn are Integers held on the object, not counted here from
    ''' other records.
    ''' </summary>
    Public Class TrackingSummary
        Public ActivityID As String
        Public GroupID As String
        Public PupilsSignedOut As Integer
        Public PupilsSignedIn As Integer
        Public DestinationID As String
    End Class


    Public Class Settings
        Public SettingKey As String
        Public settingValue As String
    End Class

    ''' <summary>
    ''' errorStr and the three ChangeCode fields are tagged NonPersistent. RoomBookingManager and
    ''' RoomBookingUser come after them but carry no tag, like the permission flags above.
    ''' </summary>
    Public Class NorleTraUser
        <NonPersistent> Public errorStr As String
        ''' <summary>
        ''' Uses the same Guid-tagged string form as the DBSID fields elsewhere, so a user lines up
        ''' with a person record by that text.
        ''' </summary>
        <DisplayType(GetType(String)), DatabaseFieldType(DbType.Guid)> Public DBSID As String
        Public Password As String
        ''' <summary>
        ''' A single string, so any list of sites inside it is encoded by whoever sets it.
        ''' </summary>
        Public Sites As String
        ''' <summary>
        ''' Every permission flag below starts as False on a new NorleTraUser. Only flags that are
        ''' explicitly set are True.
        ''' </summary>
        Public ReadVisitors As Boolean
        Public WriteVisitors As Boolean
        Public ReadStaff As Boolean
        Public WriteStaff As Boolean
        Public BasicDBSRead As Boolean
        Public FullDBSRead As Boolean
        Public WriteDBS As Boolean
        Public ReadPupils As Boolean
        Public WritePupilEvents As Boolean
        Public WritePupils As Boolean
        Public BasicEventManagement As Boolean
        Public FullEventManagement As Boolean
        Public MISManager As Boolean
        Public ClubManager As Boolean
        Public ReportManager As Boolean
        Public ConsoleAccess As Boolean
        Public StaffApp As Boolean
        Public EvacApp As Boolean
        Public SystemAdministrator As Boolean
        Public ClassMark As Boolean
        Public ClubReg As Boolean
        Public RoomBooking As Boolean
        Public SchoolAudit As Boolean


        <NonPersistent> Public ChangeCode As String
        <NonPersistent> Public ChangeCodeDate As Date
        <NonPersistent> Public ChangeCodeGUID As String
        Public RoomBookingManager As Boolean
        Public RoomBookingUser As Boolean
    End Class

    Public Class AuthDetails
        Public EmailAddress As String
        Public Password As String
        Public PartnerID As String
        Public Token As String
    End Class

    ''' <summary>
    ''' Fields declared Public in a Structure have the same access that Dim gives there, so both
    ''' ADSSOData and ADData expose every field.
    ''' </summary>
    Public Structure ADSSOData
        Public ADGroupSID As String
        Public ADSID As String
        Public ADUsername As String
    End Structure

    Public Structure ADData
        Public ADUsername As String
        Public ADPassword As String
    End Structure

    Public Class StudentInfo
        Public UPN As String
        Public FirstName As String
        Public Surname As String
        Public YearGroup As String
        Public FormGroup As String
        Public PersonID As String
        Public DateOfBirth As String
        Public AdditionalInfo As String
    End Class

    Public Class MasterAuth
        Public AuthOK As Boolean
        Public StudentAccess As Boolean
        Public VisitorAccess As Boolean
        Public StaffAccess As Boolean
        Public StaffUpload As Boolean
        Public StudentUpload As Boolean
    End Class

    ''' <summary>
    ''' StartDt and EndDt are plain DateTimes with no check here that StartDt comes first.
    ''' RecurrenceID is a plain string, while RecurringClub keeps its pattern in Recurrence and its
    ''' end in RecurrenceEnd.
    ''' </summary>
    Public Class Club
        <DisplayType(GetType(String)), DatabaseFieldType(DbType.Guid)> Public ClubID As String
        Public Name As String
        Public Description As String
        Public Owner As String
        Public StartDt As DateTime
        Public EndDt As DateTime
        Public ShowOnScreen As Boolean
        Public AllowPrebookedOnly As Boolean
        Public SiteID As String
        Public SignInCustomQuestion As String
        Public SignOutCustomQuestion As String
        Public RecurrenceID As String
      
    End Class

    Public Class RecurringClub
        Public ID As String
        Public Name As String
        Public Description As String
        Public Owner As String
        Public StartDt As DateTime
        Public EndDt As DateTime
        Public ShowOnScreen As Boolean
        Public AllowPrebookedOnly As Boolean
        Public SiteID As String
        Public SignInCustomQuestion As String
        Public SignOutCustomQuestion As String
        Public Recurrence As String
        Public RecurrenceEnd As DateTime
    End Class

    ''' <summary>
    ''' Tagged with the table name ClubMembers, with PupilID and ClubID both Guid-tagged strings and
    ''' neither tagged as primary key. PupilDetails and Actions hold a full PupilRecord and a list
    ''' of ClubActions, both Nothing until assigned.
    ''' </summary>
    <DatabaseTableName("ClubMembers")>
    Public Class ClubMember
        <DisplayType(GetType(String)), DatabaseFieldType(DbType.Guid)> Public PupilID As String
        <DisplayType(GetType(String)), DatabaseFieldType(DbType.Guid)> Public ClubID As String
        Public LastEvent As String
        Public LastEventDate As Date
        Public PupilDetails As PupilRecord
        Public Actions As List(Of ClubActions)
    End Class

    ''' <summary>
    ''' ActionID is an untagged String, while ClubID and PupilID carry the Guid and String type
    ''' tags.
    ''' </summary>
    Public Class ClubActions
        Public ActionID As String
        <DisplayType(GetType(String)), DatabaseFieldType(DbType.Guid)> Public ClubID As String
        <DisplayType(GetType(String)), DatabaseFieldType(DbType.Guid)> Public PupilID As String
        Public ActivityType As String
        Public ActivityDate As DateTime
    End Class

    Public Class EventInfo
        Public EventID As String
        Public EventName As String
        Public EventDate As Date
        Public EventTime As Date
        Public EventTemplateID As String
    End Class

    Public Class EventTemplate
        Public TemplateID As String
        Public TemplateName As String
        Public AskVisiting As Boolean
        Public DefaultVisiting As String
        Public AskCompanyName As Boolean
        Public DefaultCompany As String
        Public AskVehicle As Boolean
        Public TakePhoto As Boolean
        Public PrintBagde As Boolean
        Public AllowUnregisteredAttendees As Boolean
        Public SignInMessage As String
    End Class

    ''' <summary>
    ''' Tagged with the table name Prebooked. PreBookedID goes with PrebookID, LastActivityTime with
    ''' LastActivityDate and EMailAddress with Email. Expected, Expires and FirstSignInDate are
    ''' plain DateTimes, unlike the nullable dates on BasicVisitorDetails, so a visitor not yet
    ''' signed in still holds 1 January 0001 in FirstSignInDate.
    ''' </summary>
    <DatabaseTableName("Prebooked")>
    Public Class BasicPreBookedDetails
        <DisplayType(GetType(String)), DatabaseFieldType(DbType.Guid), DatabaseFieldName("PrebookID")> Public PreBookedID As String
        Public FirstName As String
        Public Surname As String
        Public Company As String
        Public Visiting As String
        Public VehicleReg As String
        <DisplayType(GetType(String)), DatabaseFieldType(DbType.Guid)> Public EventID As String
        Public BarcodeID As String
        Public Expected As DateTime
        Public Expires As DateTime
        Public FirstSignInDate As DateTime
        Public LastActivity As String
        <DatabaseFieldName("LastActivityDate")> Public LastActivityTime As Date
        Public Comments As String
        <DatabaseFieldName("Email")> Public EMailAddress As String
        ''' <summary>
        ''' NotifyEMail, EventName and DecodedImage are the three fields in this class tagged
        ''' NonPersistent.
        ''' </summary>
        <NonPersistent> Public NotifyEMail As String
        <DisplayType(GetType(String)), DatabaseFieldType(DbType.Guid)> Public DBSID As String
        Public GroupID As String
        Public MemberID As String
        Public DateOfInvitation As Date
        Public InvitationResponse As String
        Public MobileNumber As String
        Public PrebookedEventAttendee As Boolean
        Public SendInvite As Boolean
        Public InviteSent As Boolean
        Public SiteID As String
        <NonPersistent> Public EventName As String
        <DisplayType(GetType(String)), DatabaseFieldType(DbType.Guid)> Public StaffID As String
        Public UpdatedByConsole As Boolean
        Public CreatedByApp As Boolean
        Public TrustID As String
        <NonPersistent> Public DecodedImage As Image
        Public LastLocation As String
        Public CompanyID As Guid?
        Public CompanyVisiting As String
        public AllowVisitorMemory as boolean
    End Class

    Public Class ExtendedPrebookDetails
        Public BasicDetails As BasicPreBookedDetails
        Public ActivityDetails As List(Of VisitorActivity)
        Public QuestionAnswers As List(Of CustomAnswers)
        Public Picture As VisitorImage
    End Class


    ''' <summary>
    ''' EventID carries the Guid type tag but no DisplayType tag, while
    ''' RecurringEventDetails.EventID carries both. AdditionalQuestion is Nothing until assigned,
    ''' and CompanyID is a nullable Guid with Nothing meaning none.
    ''' </summary>
    Public Class EventDetails
        <DatabaseFieldType(DbType.Guid)> Public EventID As String
        Public EventName As String
        Public Description As String
        Public StartDateTime As Date
        Public EndDateTime As Date
        Public Host As String
        Public AskVisiting As Boolean
        Public DefaultVisiting As String
        Public AskCompany As Boolean
        Public DefaultCompany As String
        Public AskReg As Boolean
        Public TakePhoto As Boolean
        Public PrintBadge As Boolean
        Public AllowUnregisteredAttendees As Boolean
        Public SignInText As String
        Public AdditionalQuestion As List(Of CustomQuestions)
        Public BadgeID As Integer
        Public RequireAgreement As Boolean
        Public AgreementFilename As String
        Public SiteID As String
        Public AskEmail As Boolean
        Public Email As String
        ''' <summary>
        ''' InviteId is an Integer here but a String on InviteJob, so passing it across needs a
        ''' conversion.
        ''' </summary>
        Public InviteId As Integer
        Public RecurrenceId As String
        Public PermanentEvent As Boolean
        Public CompanyID As Guid?
        Public CompanyVisiting As String
        Public HideSignOutButton As Boolean
        public EnabledStaffQuickPick as boolean
        public EnabledVisitorMemory as boolean
        public ShowPrebookedQuickPick as boolean
    End Class

    Public Class ExtendedEventDetails
        Public BasicEventDetails As EventDetails
        Public Attendees As List(Of BasicPreBookedDetails)
    End Class

    ''' <summary>
    ''' Tagged with the table name RecurringEvents. AdditionalQuestion, NextOccurance and Attendees
    ''' are tagged NonPersistent; NextOccurance is a String, not a Date, and EndRecurrence is a
    ''' plain Date.
    ''' </summary>
    <DatabaseTableName("RecurringEvents")>
    Public Class RecurringEventDetails
        <DatabaseFieldType(DbType.Guid), DisplayType(GetType(String))> Public EventID As String
        Public EventName As String
        Public Description As String
        Public StartDateTime As Date
        Public EndDateTime As Date
        Public EndRecurrence As Date
        Public Host As String
        Public AskVisiting As Boolean
        Public DefaultVisiting As String
        Public AskCompany As Boolean
        Public DefaultCompany As String
        Public AskReg As Boolean
        Public TakePhoto As Boolean
        Public PrintBadge As Boolean
        Public AllowUnregisteredAttendees As Boolean
        Public SignInText As String
        <NonPersistent> Public AdditionalQuestion As List(Of CustomQuestions)
        Public BadgeID As Integer
        Public RequireAgreement As Boolean
        Public AgreementFilename As String
        Public SiteID As String
        Public Email As String
        Public Recurrence As String
        <NonPersistent> Public NextOccurance As String
        <NonPersistent> Public Attendees As List(Of BasicPreBookedDetails)
    End Class

    ''' <summary>
    ''' GroupID is an Integer here and on GroupMember, unlike the String GroupID on PupilGroup and
    ''' BasicPreBookedDetails. NumberOfMembers is a held count, not computed here from GroupMember
    ''' entries.
    ''' </summary>
    Public Class GroupDetails
        Public GroupID As Integer
        Public GroupName As String
        Public Description As String
        Public SiteID As String
        Public Enabled As Boolean
        Public NumberOfMembers As Integer
    End Class

    Public Class GroupMember
        Public GroupID As Integer
        Public MemberID As Integer
        Public FirstName As String
        Public Surname As String
        Public Company As String
        Public EMail As String
        Public MobileNumber As String
        Public VehicleReg As String
        Public Notes As String
    End Class


    Public Class SCRInfo
        Public CRBID As String
        Public FirstName As String
        Public MiddleName As String
        Public Surname As String
        Public DOB As DateTime
        Public Gender As String
        Public VisitorType As String
        Public CRBNumber As String
        Public CRBIssueDate As Date
        Public RequiresBadge As Boolean
        Public Notes As String
        Public CarReg As String
        Public Company As String
        Public BadgeType As String
        Public HouseNameNumber As String
        Public Address As String
        Public PostCode As String
        Public County As String
        Public CRBChecked As Boolean
        Public DateTimeChecked As Date
        Public List99Checked As Boolean
        Public QualificationsChecked As Boolean
        Public TimeCardRequired As Boolean
        Public CheckedBy As String
        Public MemberOfStaff As Boolean
        Public EnableRecord As Boolean
        Public SITEName As String
        Public MISID As String
        Public EMailAddress As String
        Public MobileNumber As String
    End Class

    ''' <summary>
    ''' FaceFeature is a byte array, Nothing until assigned; NorletraID is a string and FaceID an
    ''' Integer.
    ''' </summary>
    Public Class FaceData
        Public FaceID As Integer
        Public NorletraID As String
        Public DataType As String
        Public DateRegistered As DateTime
        Public FaceFeature() As Byte
    End Class

    ''' <summary>
    ''' FilterString, MailString and Action are free strings, and RunAt and ActiveTime are plain
    ''' DateTimes defaulting to 1 January 0001.
    ''' </summary>
    Public Class SystemRule
        Public ID As Integer
        Public Name As String
        Public Description As String
        Public FilterString As String
        Public Enabled As Boolean
        Public Type As String
        Public RunAt As DateTime
        Public MailString As String
        Public Email As String
        Public ActiveTime As DateTime
        Public Action As String

    End Class

    Public Class StaffInfo
        Public StaffID As String
        Public FirstName As String
        Public Surname As String
        Public Status As String
    End Class

    Public Class SiteInfo
        Public SiteID As String
        Public SiteName As String
        Public Description As String
        Public Logo As String
        Public VisitorAgreement As String
        Public SiteEmail As String
        Public SiteTelephone As String
    End Class

    ''' <summary>
    ''' AttachmentData is a string, so binary content must be turned into text, such as Base64,
    ''' before it fits here.
    ''' </summary>
    Public Class MailAttachment
        Public AttachmentName As String
        Public AttachmentData As String
    End Class

    ''' <summary>
    ''' Holds the same six fields as EmailJob in a different order, and both carry a single
    ''' MailAttachment, so only one attachment fits per message.
    ''' </summary>
    Public Class MailRequest
        Public MailFrom As String
        Public MailTo As String
        Public MailSubject As String
        Public Message As String
        Public IsHTML As Boolean
        Public Attachment As MailAttachment
    End Class

    ''' <summary>
    ''' Because this nested class is named FileInfo and System.IO is imported, a bare FileInfo
    ''' inside Structures names this class, and System.IO.FileInfo needs its full name here.
    ''' </summary>
    Public Class FileInfo
        Public FileID As Integer
        Public FileName As String
        Public FileContent As String
        Public Version As String
        Public UsedBy As String
        Public Permission As String
        Public DateUploaded As DateTime
        Public Details As String
        ''' <summary>
        ''' A Boolean tagged DbType.Int32, pairing a True/False field with an integer type.
        ''' </summary>
        <DatabaseFieldType(DbType.Int32)> Public Uploaded As Boolean
        Public Icon As String
        Public ExpiryDate As Date
        Public Description As String
    End Class

    Public Class LogEntry
        Public LogType As String
        Public LogMessage As String
    End Class

    ''' <summary>
    ''' DateProcessed is nullable while DateDownloaded is a plain Date, so only the processed date
    ''' can be Nothing.
    ''' </summary>
    Public Class CustomUpdate
        Public id As Integer
        Public Version As String
        Public DateDownloaded As Date
        Public DateProcessed As Date?

    End Class

    Public Class Reason
        Public ReasonID As Integer
        Public Discription As String
        Public ReasonType As String
        Public Mark As String

    End Class

    Public Class ActivitySummary
        Public ID As String
        Public Name As String
        Public ActivityTime As Date
        Public PersonType As String
        Public Status As String
        Public location As String
        Public SiteID As String
    End Class

    ''' <summary>
    ''' Stats is keyed by string, so each key holds one count and calling Add with an existing key
    ''' throws ArgumentException. No link is kept between the counts and the Details list.
    ''' </summary>
    Public Class ActivityStatus
        Public Stats As Dictionary(Of String, Integer)
        Public Details As List(Of ActivitySummary)
    End Class

    ''' <summary>
    ''' param1 and param2 are typed Object, so any values fit and a reader must cast them to their
    ''' runtime types.
    ''' </summary>
    Public Class QueryFilter
        Public Op As String
        Public param1 As Object
        Public param2 As Object
    End Class

    Public Class MISRule
        Public RuleID As Integer
        Public RuleName As String
        Public Description As String
        Public FilterString As String
        Public RuleAction As String
        Public RuleValue As String
        Public RuleOrder As Integer
        Public IsSixthForm As Boolean
    End Class

    ''' <summary>
    ''' filters is keyed by string, so each key holds exactly one QueryFilter; cols is a plain list
    ''' of names with no check against the table.
    ''' </summary>
    Public Class GetXMLDataObject
        Public table As String
        Public cols As List(Of String)
        Public filters As Dictionary(Of String, QueryFilter)
    End Class

    ''' <summary>
    ''' table1 and table2 each get their own column list, while one filters dictionary serves both.
    ''' </summary>
    Public Class GetXMLJoinObject
        Public table1 As String
        Public table2 As String
        Public cols1 As List(Of String)
        Public cols2 As List(Of String)
        Public filters As Dictionary(Of String, QueryFilter)
    End Class

   
  

    ''' <summary>
    ''' DateType, Days, DateFrom and DateTo are all present, and nothing in this class chooses which
    ''' of them sets a range. Line1 to Line3 are three separate strings rather than a list.
    ''' </summary>
    Public Class NorleTraReport
        Public ReportID As String
        Public ReportName As String
        Public ReportDescription As String
        Public ReportType As String
        Public DataSet As String
        Public DateType As String
        Public Days As Integer
        Public DateFrom As DateTime
        Public DateTo As DateTime
        Public Layout As String
        Public ReportFile As String
        Public BelongsTo As String
        Public LastUpdatedBy As String
        Public Privacy As String
        Public Size As String
        Public Orientation As String
        Public UserName As String
        Public Line1 As String
        Public Line2 As String
        Public Line3 As String
        Public Visible As Boolean
        Public IsEvac As Boolean
    End Class

    ''' <summary>
    ''' ReportID is a String, the same type as NorleTraReport.ReportID. RecurrenceEnd, LastRun and
    ''' StartDate are plain dates that read as 1 January 0001 when never set.
    ''' </summary>
    Public Class ScheduledReport
        Public ID As Integer
        Public Description As String
        Public ReportID As String
        Public LastEditedBy As String
        Public Recurrence As String
        Public RecurrenceEnd As DateTime
        Public LastRun As DateTime
        Public StartDate As Date
        Public Recipient As String
        Public Format As String
    End Class

    ''' <summary>
    ''' ScheduledID is an Integer, the type ScheduledReport uses for its own key, and Status and
    ''' Message are free strings.
    ''' </summary>
    Public Class ReportHistory
        Public ID As Integer
        Public ReportID As String
        Public ScheduledID As Integer
        Public Email As String
        Public DateRun As DateTime
        Public RunBy As String
        Public Status As String
        Public Message As String
    End Class



    ''' <summary>
    ''' Threshold1 and Threshold2 are Integers each paired with a colour string, and nothing here
    ''' keeps them in order.
    ''' </summary>
    Public Class Widget
        Public WidgetID As Integer
        Public WidgetName As String
        Public ReportID As String
        Public Size As String
        Public Icon As String
        Public Caption As String
        Public WidgetImage As String
        Public NorleTraCreated As Boolean
        Public BelongsTo As String
        Public UserName As String
        Public BaseColour As String
        Public Threshold1 As Integer
        Public Threshold1Colour As String
        Public Threshold2 As Integer
        Public Thresold2Colour As String
    End Class

    ''' <summary>
    ''' UserID is a String here, whereas UserSettings.UserID is a Guid.
    ''' </summary>
    Public Class UserWidgets
        Public WidgetID As Integer
        Public UserID As String
    End Class

    ''' <summary>
    ''' UserID is the only field here with the IsUpdateWhereOperator tag. widgets is tagged
    ''' NonPersistent and is Nothing until assigned.
    ''' </summary>
    Public Class DashboardLayout
        <IsUpdateWhereOperator> Public UserID As String
        Public ShowTimeLineBar As Boolean
        Public TimeLineBarHeight As Integer
        Public TimelineData As String
        Public ShowGV2 As Boolean
        Public GV1Data As String
        Public GV2Data As String
        Public ShowTrend As Boolean
        Public TrendData As String
        Public ShowDataPanel As Boolean
        Public DataPanelWidth As Integer
        Public TileLayout As String
        <NonPersistent> Public widgets As List(Of Widget)
        Public EULA As Boolean
        Public Version As String
    End Class

    Public Class Language
        Public Isocode As String
        Public LanguageName As String
        Public NativeName As String
        Public LanguageEnabled As Boolean
        Public InUse As Boolean
    End Class

    ''' <summary>
    ''' jobData is typed Object, so any of the job classes below fits and a consumer must check its
    ''' runtime type before casting. Jobid has the same name and type as JobResults.Jobid.
    ''' </summary>
    Public Class QueuedJob
        Public Jobid As String
        Public JobType As String
        Public jobData As Object
        Public NeedStatus As Boolean
        Public Submitted As DateTime
    End Class


    ''' <summary>
    ''' Data is typed Object, so a reader must cast it; Completed is a plain DateTime defaulting to
    ''' 1 January 0001.
    ''' </summary>
    Public Class JobResults
        Public Jobid As String
        Public JobStatus As String
        Public Data As Object
        Public Completed As DateTime
    End Class

    ''' <summary>
    ''' data is typed Object beside the response and message strings, so its shape depends on
    ''' whoever fills it.
    ''' </summary>
    Public Class Request
        Public response As String
        Public message As String
        Public data As Object
    End Class
    Public Class MISTestJob
        Public RequestID As String
    End Class
    Public Class EmailJob
        Public MailFrom As String
        Public MailTo As String
        Public MailSubject As String
        Public Message As String
        Public Attachment As MailAttachment
        Public IsHTML As Boolean
    End Class
    ''' <summary>
    ''' Vis holds a reference to a BasicVisitorDetails, so the job and the code that built it share
    ''' one object unless a copy is made.
    ''' </summary>
    Public Class CouchVJob
        Public Vis As BasicVisitorDetails
    End Class
    ''' <summary>
    ''' date_in and time_in are strings rather than dates, so any date work on them needs a parse
    ''' first.
    ''' </summary>
    Public Class VisInJob
        Public id As String
        Public name As String
        Public company_name As String
        Public visiting As String
        Public car_reg As String
        Public date_in As String
        Public time_in As String
    End Class


    Public Class WebSvcFileJob
        Public FileContents As String
        Public FileName As String
        Public ReportId As String
    End Class


    Public Class TranslateJob
        Public PhraseId As Integer
        Public Phrase As String
        Public Language As String
    End Class



    Public Class VisInPhotoJob
        Public VisitorID As String
        Public api_id As String
        Public image As String
    End Class
    Public Class BadgeOrderJob
        Public BO As BadgeOrder
    End Class

    Public Class SyncSlaveJob
        Public S As String
    End Class

   
    ''' <summary>
    ''' Slaves maps each string key to one DateTime, and DBSEvent holds a reference to a single
    ''' event object rather than a copy.
    ''' </summary>
    Public Class SyncMessageJob
        Public DBSEvent As DBSEvent
        Public Source As String
        Public Slaves As Dictionary(Of String, DateTime)
    End Class

    


    ''' <summary>
    ''' EventStartTime, EventEndTime and Arrival are plain DateTimes; InviteId is a String, unlike
    ''' the Integer on EventDetails.
    ''' </summary>
    Public Class InviteJob
        Public VisitorId As String
        Public ForeName As String
        Public Surname As String
        Public Company As String
        Public VehicleReg As String
        Public Email As String
        Public Visiting As String
        Public Arrival As DateTime
        Public InviteDoc As String
        Public EventName As String
        Public ScanCode As String
        Public MobileNumber As String
        Public EventStartTime As DateTime
        Public EventEndTime As DateTime
        Public AskVisiting As Boolean
        Public AskCompany As Boolean
        Public AskReg As Boolean
        Public InviteId As String
    End Class


    Public Class SMSJob
        Public JobID As String
        Public DestinationNumber As String
        Public MessageBody As String
    End Class
    ''' <summary>
    ''' SessionMarks reuses ExtendedPupil rows and LessonMarks holds LessonMark entries;
    ''' InBackground is a plain flag, False unless set.
    ''' </summary>
    Public Class MISJob
        Public JobID As String
        Public SessionMarks As List(Of ExtendedPupil)
        Public LessonMarks As List(Of LessonMark)
        Public InBackground As Boolean
    End Class


    ''' <summary>
    ''' LitOfIds is a list of string ids and IncludeThumbnails a flag, False unless set.
    ''' </summary>
    Public Class getVisitorPhotosRequest
        Public LitOfIds As List(Of String)
        Public IncludeThumbnails As Boolean
    End Class

    ''' <summary>
    ''' ScreenShot is a string, not an image object; ErrorProcessed starts False.
    ''' </summary>
    Public Class SystemError
        Public ID As Integer
        Public ErrorDateTime As DateTime
        Public LoggedInUserName As String
        Public MachineName As String
        Public ScreenShot As String
        Public ErrorMessage As String
        Public ErrorNumber As Integer
        Public ErrorProcessed As Boolean
        Public RecordID As String
    End Class

    Public Class Translation
        Public phrase As String
        Public language As String
        Public CustomPhrase As Boolean
    End Class

    ''' <summary>
    ''' IsoCode is a string, the same type as Language.Isocode.
    ''' </summary>
    Public Class TranslatedPhrase
        Public SourcePhrase As String
        Public IsoCode As String
        Public Translation As String
    End Class


    ''' <summary>
    ''' WebSvcFileJob holds the same three values under FileContents, FileName and ReportId, and
    ''' this class adds Eid.
    ''' </summary>
    Public Class UploadReportToCloudObject
        Public FileContent As String
        Public Eid As String
        Public ReportId As String
        Public FileName As String

    End Class

    ''' <summary>
    ''' The size fields are Longs, so values above Integer.MaxValue kilobytes, about 2 TB, still
    ''' fit.
    ''' </summary>
    Public Class TableUsage
        Public TableName As String
        Public UsedSpaceKb As Long
        Public TotalSpaceKb As Long
    End Class

    ''' <summary>
    ''' DenySignIn and Enabled are separate flags, and DoorId is a string.
    ''' </summary>
    Public Class Notification
        Public NotificationID As Integer
        Public Name As String
        Public Description As String
        Public NotificationType As String
        Public FilterString As String
        Public Email As String
        Public SignInMessage As String
        Public DoorId As String
        Public Enabled As Boolean
        Public DenySignIn As Boolean
    End Class

    Public Class NotificationHistory
        Public ID As Integer
        Public NotificationID As Integer
        Public Name As String
        Public NotificationDate As DateTime
        Public SystemID As String
    End Class

    ''' <summary>
    ''' TotalCost is its own Single field, not computed here from Qty and ItemCost.
    ''' </summary>
    Public Class Order
        Public OrderID As String
        Public Item As String
        Public Qty As Integer
        Public ItemCost As Single
        Public TotalCost As Single
        Public Status As String
        Public OrderDate As DateTime
        Public OrderedBy As String
        Public DBSID As String
        Public PONumber As String
        Public Comment As String
        Public InternalId As String
    End Class

    ''' <summary>
    ''' Image is a string while MainImage is a Drawing.Image, which implements IDisposable;
    ''' UseDBSImage is a separate flag beside them.
    ''' </summary>
    Public Class BadgeOrder
        Public OrderID As String
        Public InternalOrderID As String
        Public PONumber As String
        Public OrderType As String
        Public NameOnCard As String
        Public Position As String
        Public OrdDesc As String
        Public Comments As String
        Public DBSID As String
        Public OrderSent As DateTime
        Public Image As String
        Public SystemID As String
        Public Year As String
        Public Form As String
        Public ScanCode As String
        Public Status As String
        Public OrderedBy As String
        Public Title As String
        Public FirstName As String
        Public Surname As String
        Public UseDBSImage As Boolean
        Public DBSNumber As String
        Public Checked As Boolean
        Public MainImage As Drawing.Image
    End Class

    Public Class SavedBadgeOrder
        Public OrderID As String
        Public UseFirstInitial As Boolean
        Public UsePosition As Boolean
        Public SendDBS As Boolean
        Public Description As String
        Public DBSID As String
        Public Quantity As Integer
        Public Username As String
        Public OrderType As String
        Public DateModified As DateTime
        Public Completed As Boolean
        Public UseTitle As Boolean
    End Class

     

    ''' <summary>
    ''' Tagged with the table name Trusts; TrustID is a plain string, the same type as the TrustID
    ''' fields on other records.
    ''' </summary>
    <DatabaseTableName("Trusts")>
    Public Class Trust
        Public TrustID As String
        Public Description As String
        Public BaseURL As String
        Public UserName As String
        Public Password As String
        Public LastCommunicated As Date

    End Class

    ''' <summary>
    ''' MinutesLate is an Integer here, while LessonMark.MinsLate is a String.
    ''' </summary>
    Public Class ExternalMark
        Public ID As Integer
        Public PupilID As String
        Public Session As String
        Public MarkDate As DateTime
        Public Mark As String
        Public MarkWritten As Boolean
        Public Exception As Boolean
        Public DateWritten As DateTime
        Public Type As String
        Public AdditionalInfo As String
        Public MinutesLate As Integer
        Public Comments As String
    End Class

    Public Class CRProxy
        Public address As String
        Public portNumber As Integer
        Public userName As String
        Public userPassword As String
    End Class

    Public Class CRNetworkInfo
        Public baseUrl As String
        Public userName As String
        Public userPassword As String
        Public proxyInfo As CRProxy
    End Class


    ''' <summary>
    ''' Adds partnerId and securityToken to the CRNetworkInfo shape, and its proxyInfo is a Proxy
    ''' while CRNetworkInfo's is a CRProxy; the two proxy classes have the same four fields but are
    ''' distinct types.
    ''' </summary>
    Public Class NetworkInfo
        Public baseUrl As String
        Public userName As String
        Public userPassword As String
        Public partnerId As String
        Public proxyInfo As Proxy
        Public securityToken As String
    End Class

    Public Class Proxy
        Public address As String
        Public portNumber As Integer
        Public userName As String
        Public userPassword As String
    End Class


    Public Class CMStudentInfo
        Public UPN As String
        Public FirstName As String
        Public Surname As String
        Public YearGroup As String
        Public FormGroup As String
        Public PersonID As String
        Public AdditionalInfo As String
    End Class

    Public Class CMYearGroupAttendance
        Public ID As String
        Public AttendanceDate As Date
        Public SessionName As String
        Public AttendanceMark As String
        Public MinuteLate As Integer
        Public Comments As String
        Public PupilInfo As CMStudentInfo

    End Class


    ''' <summary>
    ''' Has the same seven fields as CMYearGroupAttendance, so the two carry identical data under
    ''' different type names.
    ''' </summary>
    Public Class CMFormGroupAttendance
        Public ID As String
        Public AttendanceDate As Date
        Public SessionName As String
        Public AttendanceMark As String
        Public MinuteLate As Integer
        Public Comments As String
        Public PupilInfo As CMStudentInfo
    End Class


    Public Class CMYearGroup
        Public ID As String
        Public Description As String
    End Class


    Public Class CMFormGroup
        Public ID As String
        Public Description As String
    End Class


    Public Class CMStaffInfo
        Public FirstName As String
        Public Surname As String
        Public PersonID As String
    End Class


    ''' <summary>
    ''' StaffID and StudentID are Integers here, while CMAchievementInfo and NegativeBehaviourItem
    ''' hold them as strings.
    ''' </summary>
    Public Class CMBehaviourInfo
        Public Comment As String
        Public EventDate As Date
        Public EventLocation As String
        Public NegativeOutcome As String
        Public nType As String
        Public Points As Integer
        Public StaffID As Integer
        Public Status As String
        Public StudentID As Integer
        Public Subject As String
    End Class


    Public Class CMAchievementInfo
        Public BehaviourType As String
        Public Comment As String
        Public EventDate As Date
        Public Points As Integer
        Public PositiveOutcome As String
        Public StaffID As String
        Public StudentID As String
        Public Subject As String
    End Class

    ''' <summary>
    ''' Each list holds a different Code/Description type; the five types have the same shape, but a
    ''' value of one cannot be added to another's list without copying.
    ''' </summary>
    Public Class CMNegativeBehaviourDetails
        Public BehaviourStatus As List(Of CMBehaviourEventStatus)
        Public NegativeOutcomes As List(Of CMNegativeoutcome)
        Public EventLocations As List(Of CMEventlocation)
        Public NegativeEventTypes As List(Of CMNegativeeventtype)
        Public BehaviourSubjects As List(Of CMBehavioursubject)
    End Class

    Public Class CMBehaviourEventStatus
        Public Code As String
        Public Description As String
    End Class

    Public Class CMNegativeoutcome
        Public Code As String
        Public Description As String
    End Class

    Public Class CMEventlocation
        Public Code As String
        Public Description As String
    End Class

    Public Class CMNegativeeventtype
        Public Code As String
        Public Description As String
    End Class

    Public Class CMBehavioursubject
        Public Code As String
        Public Description As String
    End Class

    Public Class CMMarkUpdateInfo
        Public Comment As String
        Public Mark As String
        Public MinsLate As Integer
        Public PersonID As String
        Public RegisterDate As Date
        Public Session As String
    End Class

    ''' <summary>
    ''' MarkWritten is a String here but a Boolean on PupilEvent and ExternalMark, and DateUploaded
    ''' is a String too.
    ''' </summary>
    Public Class SessionMark
        Public PupilID As String
        Public SessionDate As Date
        Public Session As String
        Public PersonID As String
        Public MarkWritten As String
        Public EventDateTime As DateTime
        Public MinsLate As Integer
        Public Comment As String
        Public DinnerCode As String
        Public DateUploaded As String
        Public UploadSuccess As Boolean
    End Class

    ''' <summary>
    ''' Groups three lists of Code/Description types, each Nothing until assigned.
    ''' </summary>
    Public Class CMPositiveBehaviourDetails
        Public PositiveOutcomes As List(Of CMPositiveoutcome)
        Public EventSubjects As List(Of CMEventsubject)
        Public PositiveEventTypes As List(Of CMPositiveeventtype)
    End Class

    Public Class CMPositiveoutcome
        Public Code As String
        Public Description As String
    End Class

    Public Class CMEventsubject
        Public Code As String
        Public Description As String
    End Class

    Public Class CMPositiveeventtype
        Public Code As String
        Public Description As String
    End Class

    Public Class CMStudentImages
        Public StudentID As String
        Public StudentImage As String
    End Class


    Public Class ClassMarkSessionMark
        Public PupilID As String
        Public PersonID As String
        Public Session As String
        Public Mark As String
        Public Comment As String
        Public MinsLate As Integer
    End Class


    Public Class FormAttendance
        Public PupilID As String
        Public MISID As String
        Public Session As String
        Public MinsLate As Integer
        Public Reason As String
        Public Mark As String
    End Class

    ''' <summary>
    ''' WorkingHoursPerDay is a TimeSpan, so a day need not be whole hours; 07:30:00 holds seven and
    ''' a half. WorkingDaysPerWeek is an Integer.
    ''' </summary>
    Public Class Department
        Public ID As String
        Public Name As String
        Public LineManager As String
        Public Enabled As Boolean
        Public WorkingHoursPerDay As TimeSpan
        Public WorkingDaysPerWeek As Integer
        Public EvacGroup As String
    End Class

    ''' <summary>
    ''' Authorised and Denied are separate flags, so nothing here stops both being True.
    ''' HolidayDaysTaken is a Decimal, so a half day fits as 0.5, while HolidayAllowance.allowance
    ''' is an Integer.
    ''' </summary>
    Public Class Absence
        <DatabasePrimaryKey, DatabaseFieldType(DbType.Guid), DisplayType(GetType(String))> Public ID As String
        <DatabaseFieldType(DbType.Guid), DisplayType(GetType(String))> Public DBSID As String
        Public Comments As String
        Public Authorised As Boolean
        Public Denied As Boolean
        <DatabaseFieldType(DbType.Guid), DisplayType(GetType(String))> Public HandledBy As String
        Public DateFrom As Date
        Public DateTo As Date
        Public AbsenceType As String
        Public TakeFromHolidayAllowance As Boolean
        public HolidayDaysTaken as Decimal
    End Class


    ''' <summary>
    ''' TakeFromHolidayAllowance also appears on Absence, so each absence carries its own copy of
    ''' the flag.
    ''' </summary>
    Public Class AbsenceType
        <DatabasePrimaryKey, DatabaseFieldType(DbType.Guid), DisplayType(GetType(String))> Public ID As String
        Public Name As String
        Public TakeFromHolidayAllowance As Boolean
    End Class

    ''' <summary>
    ''' DBSID is an untagged String here, and Year and allowance are Integers.
    ''' </summary>
    Public Class HolidayAllowance
        Public ID As String
        Public Department As String
        Public DBSID As String
        Public Year As Integer
        Public allowance As Integer
    End Class


    ''' <summary>
    ''' UserId goes with the column UserID, differing only in case, and Fingerprint with FMD;
    ''' Fingerprint is held as a string.
    ''' </summary>
    Public Class FingerPrintInfo
        Public FingerprintID As String
        <DatabaseFieldName("UserID")> Public UserId As String
        Public UserType As String
        Public FingerType As String
        <DatabaseFieldName("FMD")> Public Fingerprint As String
        Public Description As String
    End Class


    ''' <summary>
    ''' Marked DataContract, so the data contract serializer takes only members marked DataMember,
    ''' and all four fields here carry that mark.
    ''' </summary>
    <DataContract()>
    Public Class InViewMessage
        <DataMember()>
        <DatabaseFieldType(DbType.Guid), DisplayType(GetType(String))> Public MessageID As String
        <DataMember()>
        Public MessageTime As DateTime
        <DataMember()>
        Public MessageContents As String
        <DataMember()>
        Public MessageType As String
    End Class

    Public Class HUDMessage
        Public ID As String
        Public DBSID As String
        Public MsgType As String
        Public LinkID As String
        Public Comment As String
        Public MsgFrom As String
        Public DateAdded As Date
        Public Received As Boolean
    End Class

    ''' <summary>
    ''' LastTouch and LastMessage are plain Dates, and Newmessages is a flag held separately.
    ''' </summary>
    Public Class HUDDetail
        Public DBSID As String
        Public LastTouch As Date
        Public LastMessage As Date
        Public Newmessages As Boolean
    End Class

    Public Class WorkingHours
        Public ID As String
        Public LinkID As String
        ''' <summary>
        ''' This numbering matches .NET DayOfWeek, so CInt of a date's DayOfWeek lines up with Day;
        ''' Wednesday is 3.
        ''' </summary>
        Public Day As Integer 'Sunday = 0
        Public StartTime As Date
        Public EndTime As Date
    End Class


    ''' <summary>
    ''' DateFrom and DateTo are plain Dates with no check here that DateFrom comes first.
    ''' </summary>
    Public Class StatutoryHoliday
        Public ID As String
        Public DateFrom As Date
        Public DateTo As Date
        Public Info As String
    End Class

    ''' <summary>
    ''' Tagged with the table name Satellites; Name goes with the column SatelliteName, the same
    ''' column name DBSEvent.SatelliteLocation is tagged with.
    ''' </summary>
    <DatabaseTableName("Satellites")>
    Public Class SatelliteInfo
        Public ID As Guid
        <DatabaseFieldName("SatelliteName")> Public Name As String
        Public LocalSatellite As Boolean
        Public HardwareID As String
    End Class

End Class
