-- The database the data classes of src/ read and write: every table and column their SQL names,
-- spelled as that SQL spells them, in SQLite form for the SQL Server stand-in in stubs/.

CREATE TABLE Entity (
  CustomerID INTEGER PRIMARY KEY AUTOINCREMENT, EntityName TEXT, EntityType TEXT, EntityNumber TEXT,
  Branches TEXT, Street TEXT, Suburb TEXT, Town TEXT, Province TEXT, Country TEXT,
  PostalBoxNumber TEXT, PostalDistrict TEXT, PostalCountry TEXT, TelNumber TEXT, Website TEXT,
  FaxAddress TEXT, MarketSegment TEXT, Industry TEXT, ProductSold TEXT, ProductsBought TEXT,
  SalesPerson TEXT, OnHold TEXT, Contract TEXT, EntityId TEXT
);
CREATE TABLE tbl_Users (
  UserID INTEGER PRIMARY KEY AUTOINCREMENT, Email TEXT, Password TEXT, EntityKey TEXT,
  CustomerID INTEGER, CydanexPersID TEXT, Title TEXT, Name TEXT, Surname TEXT, Position TEXT,
  Country TEXT, SBU TEXT, Telephone TEXT, FaxCode TEXT, Access TEXT, Accepted BIT,
  LastLoggedIn DATETIME
);
CREATE TABLE tbl_KPI (
  KPIID INTEGER PRIMARY KEY AUTOINCREMENT, EntityKey TEXT, DocumentID TEXT, CustomerName TEXT,
  Email TEXT, DateCreated DATETIME, Originator TEXT
);
CREATE TABLE tbl_Documents (
  DocID INTEGER PRIMARY KEY AUTOINCREMENT, EntityKey TEXT, DocumentsID TEXT, CustomerName TEXT,
  Date DATETIME, ToCustomer TEXT, FromCustomer TEXT, DocumentationType TEXT, SiteName TEXT,
  DateCreated DATETIME, Originator TEXT
);
CREATE TABLE tbl_KAM (
  KAMID INTEGER PRIMARY KEY AUTOINCREMENT, EntityKey TEXT, DocumentID TEXT, DateCreated DATETIME,
  LifeOfMine INTEGER, PriceSensitivity INTEGER, PotentialTurnover INTEGER, Profitability INTEGER,
  Margins INTEGER, UpdatedBy TEXT
);
CREATE TABLE tbl_TrafficLights (
  TrafficID INTEGER PRIMARY KEY AUTOINCREMENT, EntityKey TEXT, DocumentID TEXT, EvaluationDoneBy TEXT,
  NextSession DATETIME, DateCreated DATETIME, UpdatedBy TEXT, Originator TEXT, OverallLight TEXT,
  Red1 BIT, Red2 BIT, Red3 BIT, Red4 BIT, Red5 BIT, Red6 BIT, Red7 BIT, Red8 BIT, Red9 BIT, Red10 BIT,
  Red11 BIT, Red12 BIT, Red13 BIT, Amber1 BIT, Amber2 BIT, Amber3 BIT, Amber4 BIT, Amber5 BIT,
  Amber6 BIT, Amber7 BIT, Amber8 BIT, Amber9 BIT, Amber10 BIT, Amber11 BIT, Amber12 BIT, Amber13 BIT,
  Amber14 BIT, Amber15 BIT, Amber16 BIT, Amber17 BIT, Amber18 BIT, Amber19 BIT, Amber20 BIT,
  Amber21 BIT, Amber22 BIT, Amber23 BIT, Amber24 BIT, Amber25 BIT, Amber26 BIT, Amber27 BIT,
  Amber28 BIT, Amber29 BIT, Amber30 BIT, Green1 BIT, Green2 BIT, Green3 BIT, Green4 BIT, Green5 BIT,
  Green6 BIT, Green7 BIT, Green8 BIT, Green9 BIT, Green10 BIT, Green11 BIT, Green12 BIT, Green13 BIT,
  Green14 BIT, Green15 BIT, Green16 BIT, Green17 BIT, Green18 BIT, Green19 BIT, Green20 BIT,
  Green21 BIT
);
CREATE TABLE tbl_BatteryLimits (
  BatteryID INTEGER PRIMARY KEY AUTOINCREMENT, EntityKey TEXT, DocumentID TEXT, CustomerName TEXT,
  Description TEXT, DateCreated DATETIME, Originator TEXT
);
CREATE TABLE tbl_Brickwallings (
  BrickID INTEGER PRIMARY KEY AUTOINCREMENT, EntityKey TEXT, DocumentID TEXT, CustomerName TEXT,
  Description TEXT, DateCreated DATETIME, DoneBy TEXT, UpdatedBy TEXT, ScoreNow1 INTEGER,
  ScoreNow2 INTEGER, ScoreNow3 INTEGER, ScoreNow4 INTEGER, ScoreNow5 INTEGER, ScoreNow6 INTEGER,
  ScoreNow7 INTEGER, ScoreNow8 INTEGER, ScoreNow9 INTEGER, ScoreNow10 INTEGER, ScoreNow11 INTEGER,
  ScoreNow12 INTEGER, ScoreNow13 INTEGER, ScoreNow14 INTEGER, ScoreNow15 INTEGER, ScoreNow16 INTEGER,
  ScoreNow17 INTEGER, ScoreNow18 INTEGER, ScoreNow19 INTEGER, ScoreNow20 INTEGER, ScoreNow21 INTEGER,
  ScoreNow22 INTEGER, ScoreNow23 INTEGER, ScoreNow24 INTEGER, ScoreNow25 INTEGER, ScoreAim1M1 INTEGER,
  ScoreAim1M2 INTEGER, ScoreAim1M3 INTEGER, ScoreAim1M4 INTEGER, ScoreAim1M5 INTEGER,
  ScoreAim1M6 INTEGER, ScoreAim1M7 INTEGER, ScoreAim1M8 INTEGER, ScoreAim1M9 INTEGER,
  ScoreAim1M10 INTEGER, ScoreAim1M11 INTEGER, ScoreAim1M12 INTEGER, ScoreAim1M13 INTEGER,
  ScoreAim1M14 INTEGER, ScoreAim1M15 INTEGER, ScoreAim1M16 INTEGER, ScoreAim1M17 INTEGER,
  ScoreAim1M18 INTEGER, ScoreAim1M19 INTEGER, ScoreAim1M20 INTEGER, ScoreAim1M21 INTEGER,
  ScoreAim1M22 INTEGER, ScoreAim1M23 INTEGER, ScoreAim1M24 INTEGER, ScoreAim1M25 INTEGER,
  ScoreAim2M1 INTEGER, ScoreAim2M2 INTEGER, ScoreAim2M3 INTEGER, ScoreAim2M4 INTEGER,
  ScoreAim2M5 INTEGER, ScoreAim2M6 INTEGER, ScoreAim2M7 INTEGER, ScoreAim2M8 INTEGER,
  ScoreAim2M9 INTEGER, ScoreAim2M10 INTEGER, ScoreAim2M11 INTEGER, ScoreAim2M12 INTEGER,
  ScoreAim2M13 INTEGER, ScoreAim2M14 INTEGER, ScoreAim2M15 INTEGER, ScoreAim2M16 INTEGER,
  ScoreAim2M17 INTEGER, ScoreAim2M18 INTEGER, ScoreAim2M19 INTEGER, ScoreAim2M20 INTEGER,
  ScoreAim2M21 INTEGER, ScoreAim2M22 INTEGER, ScoreAim2M23 INTEGER, ScoreAim2M24 INTEGER,
  ScoreAim2M25 INTEGER
);
CREATE TABLE tbl_PTO (
  PTOID INTEGER PRIMARY KEY AUTOINCREMENT, EntityKey TEXT, DocumentID TEXT, CustomerName TEXT,
  DateCreated DATETIME, Originator TEXT
);
CREATE TABLE tbl_Checklists (
  ChecklistID INTEGER PRIMARY KEY AUTOINCREMENT, EntityKey TEXT, DocumentID TEXT, CustomerName TEXT,
  DateCreated DATETIME, Originator TEXT, ChecklistType TEXT, Description TEXT
);
CREATE TABLE tbl_ChecklistTypes (
  ChecklistTypeID INTEGER PRIMARY KEY AUTOINCREMENT, Type TEXT
);
CREATE TABLE tbl_SAR (
  SARID INTEGER PRIMARY KEY AUTOINCREMENT, EntityKey TEXT, Description TEXT, CustomerName TEXT,
  DateCreated DATETIME, Originator TEXT
);
CREATE TABLE tbl_SpotCheck (
  SpotCheckID INTEGER PRIMARY KEY AUTOINCREMENT, EntityKey TEXT, Description TEXT, CustomerName TEXT,
  DateCreated DATETIME, Originator TEXT, DocumentID TEXT
);
CREATE TABLE tbl_SaleForecast (
  SaleID INTEGER PRIMARY KEY AUTOINCREMENT, EntityKey TEXT, SalePerson TEXT, Product TEXT,
  DateCreated DATETIME, Originator TEXT, ProductID INTEGER, JanF TEXT, JanA TEXT, JanB TEXT,
  FebF TEXT, FebA TEXT, FebB TEXT, MarF TEXT, MarA TEXT, MarB TEXT, AprF TEXT, AprA TEXT, AprB TEXT,
  MayF TEXT, MayA TEXT, MayB TEXT, JunF TEXT, JunA TEXT, JunB TEXT, JulF TEXT, JulA TEXT, JulB TEXT,
  AugF TEXT, AugA TEXT, AugB TEXT, SepF TEXT, SepA TEXT, SepB TEXT, OctF TEXT, OctA TEXT, OctB TEXT,
  NovF TEXT, NovA TEXT, NovB TEXT, DecF TEXT, DecA TEXT, DecB TEXT
);
CREATE TABLE tbl_TestWork (
  TestID INTEGER PRIMARY KEY AUTOINCREMENT, EntityKey TEXT, Description TEXT, CustomerName TEXT,
  DateCreated DATETIME, Originator TEXT, DocumentID TEXT
);
CREATE TABLE tbl_VMPresentations (
  VMPresID INTEGER PRIMARY KEY AUTOINCREMENT, EntityKey TEXT, Description TEXT, CustomerName TEXT,
  DateCreated DATETIME, Originator TEXT, DocumentID TEXT
);
CREATE TABLE tbl_Samples (
  SampleID INTEGER PRIMARY KEY AUTOINCREMENT, EntityKey TEXT, ReportName TEXT, RequestOrigin TEXT,
  Customer TEXT, ContactPerson TEXT, Products TEXT, Quantities TEXT, Comments TEXT, Delivery TEXT,
  Instructions TEXT, ReasonForSample TEXT, RequestedBy TEXT, AdditionalInfo TEXT, SamplePickedBy TEXT,
  DatePicked DATETIME, SendorCollect TEXT, SentTo TEXT, Message TEXT, Completed TEXT
);
CREATE TABLE tbl_Complaints (
  ComplaintID INTEGER PRIMARY KEY AUTOINCREMENT, Entity TEXT, DocumentID TEXT, Originator TEXT,
  ComplaintNumberUser TEXT, ComplaintNumberSeq TEXT, ComplaintNumberYear TEXT,
  ReceivedFromAgainst TEXT, Customer TEXT, ComplaintDate DATETIME, ReceivedBy TEXT,
  PublicorPrivate TEXT, ComplaintType TEXT, ContactTelephone TEXT, ContactName TEXT,
  ContactMobile TEXT, ContactEmail TEXT, SiteName TEXT, ProductIssueOrComplaint TEXT,
  ProductName TEXT, Reason TEXT, ProductManager TEXT, ComplaintDetails TEXT, BatchNumber TEXT,
  Department TEXT, Quantity INTEGER, ResponsiblePerson TEXT, DescriptionofProblem TEXT,
  DetailsOfProblem TEXT, ImmediteActionTaken TEXT, ImmediateActionBy TEXT,
  PersonsToBefalsetified TEXT, falsetificationsSent BIT, NumberofInvestigations INTEGER,
  InvestigationDescription1 TEXT, InvestigationAssignedTo1 TEXT, InvestigationDueDate1Date DATETIME,
  InvestigationCompletedDate1Date DATETIME, InvestigationSpecification1 TEXT,
  InvestigationResults1 TEXT, InvestigationComments1 TEXT, InvestigationDescription2 TEXT,
  InvestigationAssignedTo2 TEXT, InvestigationDueDate2Date DATETIME,
  InvestigationCompletedDate2Date DATETIME, InvestigationSpecification2 TEXT,
  InvestigationResults2 TEXT, InvestigationComments2 TEXT, InvestigationDescription3 TEXT,
  InvestigationAssignedTo3 TEXT, InvestigationDueDate3Date DATETIME,
  InvestigationCompletedDate3Date DATETIME, InvestigationSpecification3 TEXT,
  InvestigationResults3 TEXT, InvestigationComments3 TEXT, InvestigationDescription4 TEXT,
  InvestigationAssignedTo4 TEXT, InvestigationDueDate4Date DATETIME,
  InvestigationCompletedDate4Date DATETIME, InvestigationSpecification4 TEXT,
  InvestigationResults4 TEXT, InvestigationComments4 TEXT, InvestigationDescription5 TEXT,
  InvestigationAssignedTo5 TEXT, InvestigationDueDate5Date DATETIME,
  InvestigationCompletedDate5Date DATETIME, InvestigationSpecification5 TEXT,
  InvestigationResults5 TEXT, InvestigationComments5 TEXT, NewInvestigationDescription TEXT,
  NewInvestigationAssignedTo TEXT, NewInvestigationDueDate DATETIME,
  NewInvestigationCompletedDate DATETIME, NewInvestigationSpecification TEXT,
  NewInvestigationResults TEXT, ComplaintValid BIT, NumberofCorrectiveActions INTEGER,
  CorrectiveActionDescription1 TEXT, CorrectiveActionDue1Date DATETIME,
  CorrectiveActionAssignedTo1 TEXT, CorrectiveActionCompletedDate1Date DATETIME,
  PersoNotifiedofCorrectiveAction1 TEXT, NotificationofCorrectiveActionsSent1 TEXT,
  ActiontoEliminateCause1 TEXT, CorrectiveActionDescription2 TEXT, CorrectiveActionDue2Date DATETIME,
  CorrectiveActionAssignedTo2 TEXT, CorrectiveActionCompletedDate2Date DATETIME,
  PersonNotifiedofCorrectiveAction2 TEXT, NotificationofCorrectiveActionsSent2 TEXT,
  ActiontoEliminateCause2 TEXT, CorrectiveActionDescription3 TEXT, CorrectiveActionDue3Date DATETIME,
  CorrectiveActionAssignedTo3 TEXT, CorrectiveActionCompletedDate3Date DATETIME,
  PersonNotifiedofCorrectiveAction3 TEXT, NotificationofCorrectiveActionsSent3 TEXT,
  ActiontoEliminateCause3 TEXT, CorrectiveActionDescription4 TEXT, CorrectiveActionDue4Date DATETIME,
  CorrectiveActionAssignedTo4 TEXT, CorrectiveActionCompletedDate4Date DATETIME,
  PersonNotifiedofCorrectiveAction4 TEXT, NotificationofCorrectiveActionsSent4 TEXT,
  ActiontoEliminateCause4 TEXT, CorrectiveActionDescription5 TEXT, CorrectiveActionDue5Date DATETIME,
  CorrectiveActionAssignedTo5 TEXT, CorrectiveActionCompletedDate5Date DATETIME,
  PersonNotifiedofCorrectiveAction5 TEXT, FalsetificationofCorrectiveActionsSent5 TEXT,
  ActiontoEliminateCause5 TEXT, FinalDispositionDueDateDate DATETIME, FinalDispositionAssignedTo TEXT,
  FinalDispositionCompletionDateDate DATETIME, PersonNotifiedofFinalDisposition TEXT,
  FinalDispositionfalsetificationsSent TEXT, RelevantReports TEXT, CustomerSupplierFeedback TEXT,
  CustomerSuppierContact TEXT, FeedbackDueDateDate DATETIME, FeedbackAssignedTo TEXT,
  FeedbackCompletionDateDate DATETIME, PersonNotifiedofFeedback TEXT, CustomerSupplierResponse TEXT,
  CustomerFeedbackDateDate DATETIME, CustomerFeedbackAttachments TEXT, CustomerEmail TEXT,
  CustomerComments TEXT, FinalSignOffDetails TEXT, FinalSignOffStatus TEXT, FinalSignOffGroup TEXT,
  FinalSignOffDateDate DATETIME
);
