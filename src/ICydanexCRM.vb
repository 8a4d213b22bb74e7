' Declares the WCF service contract for a CRM back end, where every operation takes a Token string
' first and returns a String. Most record kinds share one shape: an Insert with the record's
' fields, an Update with the same fields after an integer key, a GetAll filtered by EntityKey and
' a customer identifier, and a GetSpec that takes one key. The contract fixes only operation
' names, parameter names, order and types, which WCF turns into the messages clients send. What
' the token means and what the returned strings contain is left to the implementing class.
Imports System.ServiceModel
Imports System.Web
''' <summary>
''' ServiceContract exposes the interface as an endpoint contract, and only members marked
''' OperationContract are callable by clients, so a new method needs that attribute too.
''' </summary>
<ServiceContract()>
Public Interface ICydanexCRM

    ''' <summary>
    ''' No password is passed at registration; of the user operations only UpdateUser and
    ''' AuthenticateUser carry one, and CustomerID is a non-nullable Integer that must always be
    ''' sent.
    ''' </summary>
    <OperationContract()>
    Function RegisterUser(ByVal Token As String, ByVal EntityKey As String, ByVal CustomerID As Integer, ByVal Title As String, ByVal Name As String, ByVal Surname As String, ByVal Position As String, ByVal Country As String, ByVal SBU As String, ByVal Telephone As String, ByVal FaxCode As String, ByVal Email As String, ByVal Access As String) As String

    ''' <summary>
    ''' Repeats RegisterUser's fields after the UserID key and adds Password, Accepted and
    ''' LastLoggedIn; because Boolean and Date are value types, a caller must send an Accepted and a
    ''' LastLoggedIn value even when it only means to change profile fields.
    ''' </summary>
    <OperationContract()>
    Function UpdateUser(ByVal Token As String, ByVal UserID As Integer, ByVal EntityKey As String, ByVal CustomerID As Integer, ByVal Title As String, ByVal Name As String, ByVal Surname As String, ByVal Position As String, ByVal Country As String, ByVal SBU As String, ByVal Telephone As String, ByVal FaxCode As String, ByVal Email As String, ByVal Access As String, ByVal Password As String, ByVal Accepted As Boolean, ByVal LastLoggedIn As Date) As String

    ''' <summary>
    ''' Carries only the key and a timestamp, so a caller can set LastLoggedIn without resending
    ''' every field that UpdateUser requires.
    ''' </summary>
    <OperationContract()>
    Function UpdateUserLastLoggedIn(ByVal Token As String, ByVal UserID As Integer, ByVal LastLoggedIn As Date) As String

    ''' <summary>
    ''' Accepted and Filter are plain Booleans and cannot be left unset; how they combine with
    ''' SearchString is decided by the implementation, not by this contract.
    ''' </summary>
    <OperationContract()>
    Function GetAllUsers(ByVal Token As String, ByVal SearchString As String, ByVal Accepted As Boolean, ByVal Filter As Boolean) As String

    ''' <summary>
    ''' Takes the same integer UserID that UpdateUser and UpdateUserLastLoggedIn use as their key.
    ''' </summary>
    <OperationContract()>
    Function GetSpecUser(ByVal Token As String, ByVal UserID As Integer) As String

    ''' <summary>
    ''' Credentials arrive as plain Email and Password strings beside the Token, and the outcome
    ''' comes back as a String like every other operation rather than as a typed flag.
    ''' </summary>
    <OperationContract()>
    Function AuthenticateUser(ByVal Token As String, ByVal Email As String, ByVal Password As String) As String

    ''' <summary>
    ''' Only Token is marked ByVal, but Visual Basic passes the others ByVal by default, so nothing
    ''' differs; every field is a String, including OnHold and Contract, and FaxAdress must keep its
    ''' spelling because parameter names are part of the wire contract.
    ''' </summary>
    <OperationContract()>
    Function InsertCustomer(ByVal Token As String, EntityName As String, EntityType As String, EntityNumber As String, Branches As String, Street As String, Suburb As String, Town As String, Province As String, Country As String, PostalBoxNumber As String, PostalDistrict As String, TelNumber As String, PostalCountry As String, Website As String, FaxAdress As String, MarketSegment As String, Industry As String, ProductSold As String, ProductsBought As String, SalesPerson As String, OnHold As String, Contract As String) As String

    ''' <summary>
    ''' Same fields in the same order as InsertCustomer with the integer CustomerID placed right
    ''' after Token, a key-after-Token pattern that every later Update follows except
    ''' UpdateComplaint.
    ''' </summary>
    <OperationContract()>
    Function UpdateCustomer(ByVal Token As String, CustomerID As Integer, EntityName As String, EntityType As String, EntityNumber As String, Branches As String, Street As String, Suburb As String, Town As String, Province As String, Country As String, PostalBoxNumber As String, PostalDistrict As String, TelNumber As String, PostalCountry As String, Website As String, FaxAdress As String, MarketSegment As String, Industry As String, ProductSold As String, ProductsBought As String, SalesPerson As String, OnHold As String, Contract As String) As String

    <OperationContract()>
    Function GetSpecCustomer(ByVal Token As String, ByVal CustomerID As Integer) As String

    ''' <summary>
    ''' Customers are filtered by SearchString alone, with no EntityKey, unlike the per-record
    ''' GetAll operations below.
    ''' </summary>
    <OperationContract()>
    Function GetAllCustomers(ByVal Token As String, ByVal SearchString As String) As String

    ''' <summary>
    ''' Like most record inserts below, a KPI carries an EntityKey and a DocumentID string, and
    ''' DateCreated is a non-nullable Date that the caller always supplies.
    ''' </summary>
    <OperationContract()>
    Function InsertKPI(ByVal Token As String, ByVal EntityKey As String, DocumentID As String, CustomerName As String, Email As String, DateCreated As Date, Originator As String) As String

    <OperationContract()>
    Function UpdateKPI(ByVal Token As String, ByVal KPIID As Integer, EntityKey As String, DocumentID As String, CustomerName As String, Email As String, DateCreated As Date, Originator As String) As String

    ''' <summary>
    ''' CustomerID is a String here and in the GetAll operations for documents, KAMs, traffic
    ''' lights, battery limits and brickwallings, but an Integer from GetAllPTO onward; clients must
    ''' send the type each operation declares.
    ''' </summary>
    <OperationContract()>
    Function GetAllKPIs(ByVal Token As String, ByVal EntityKey As String, ByVal CustomerID As String) As String

    <OperationContract()>
    Function GetSpecKPI(ByVal Token As String, ByVal KPIID As Integer) As String


    ''' <summary>
    ''' Carries two dates, DateCreated and DatePicked; both are value types, so a document with no
    ''' pick date still needs some Date sent.
    ''' </summary>
    <OperationContract()>
    Function InsertDocument(ByVal Token As String, ByVal EntityKey As String, DocumentID As String, CustomerName As String, ToCustomer As String, FromCustomer As String, DocumentationType As String, SiteName As String, DateCreated As Date, DatePicked As Date, Originator As String) As String


    ''' <summary>
    ''' The key is named DocID, separate from the DocumentID string that follows it, and
    ''' GetSpecDocument takes the same DocID.
    ''' </summary>
    <OperationContract()>
    Function UpdateDocument(ByVal Token As String, DocID As Integer, ByVal EntityKey As String, DocumentID As String, CustomerName As String, ToCustomer As String, FromCustomer As String, DocumentationType As String, SiteName As String, DateCreated As Date, DatePicked As Date, Originator As String) As String

    <OperationContract()>
    Function GetAllDocuments(ByVal Token As String, ByVal EntityKey As String, ByVal CustomerID As String) As String

    <OperationContract()>
    Function GetSpecDocument(ByVal Token As String, ByVal DocID As Integer) As String


    ''' <summary>
    ''' The five ratings from LifeOfMine to Margins are Integers, so fractional values cannot be
    ''' sent, and the author field is UpdatedBy rather than Originator.
    ''' </summary>
    <OperationContract()>
    Function InsertKAM(ByVal Token As String, EntityKey As String, DocumentID As String, LifeOfMine As Integer, PriceSensitivity As Integer, PotentialTurnover As Integer, Profitability As Integer, Margins As Integer, DateCreated As Date, UpdatedBy As String) As String

    ''' <summary>
    ''' Same ratings in the same order as InsertKAM, after the KAMID key that GetSpecKAM also takes.
    ''' </summary>
    <OperationContract()>
    Function UpdateKAM(ByVal Token As String, ByVal KAMID As Integer, EntityKey As String, DocumentID As String, LifeOfMine As Integer, PriceSensitivity As Integer, PotentialTurnover As Integer, Profitability As Integer, Margins As Integer, DateCreated As Date, UpdatedBy As String) As String

    <OperationContract()>
    Function GetAllKAMs(ByVal Token As String, ByVal EntityKey As String, ByVal CustomerID As String) As String

    <OperationContract()>
    Function GetSpecKAM(ByVal Token As String, ByVal KAMID As Integer) As String


    ''' <summary>
    ''' Takes OverallLight as a String plus 64 positional Boolean flags, Red1 to Red13, Amber1 to
    ''' Amber30 and Green1 to Green21, along with a required NextSession Date; the overall light and
    ''' the flags travel independently, so any agreement between them rests on the caller or the
    ''' implementation.
    ''' </summary>
    <OperationContract()>
    Function InsertTrafficLight(ByVal Token As String, EntityKey As String, DocumentID As String, EvaluationDoneBy As String, NextSession As Date, DateCreated As Date, UpdatedBy As String, Originator As String, OverallLight As String,
    Red1 As Boolean,
Red2 As Boolean,
Red3 As Boolean,
Red4 As Boolean,
Red5 As Boolean,
Red6 As Boolean,
Red7 As Boolean,
Red8 As Boolean,
Red9 As Boolean,
Red10 As Boolean,
Red11 As Boolean,
Red12 As Boolean,
Red13 As Boolean,
Amber1 As Boolean,
Amber2 As Boolean,
Amber3 As Boolean,
Amber4 As Boolean,
Amber5 As Boolean,
Amber6 As Boolean,
Amber7 As Boolean,
Amber8 As Boolean,
Amber9 As Boolean,
Amber10 As Boolean,
Amber11 As Boolean,
Amber12 As Boolean,
Amber13 As Boolean,
Amber14 As Boolean,
Amber15 As Boolean,
Amber16 As Boolean,
Amber17 As Boolean,
Amber18 As Boolean,
Amber19 As Boolean,
Amber20 As Boolean,
Amber21 As Boolean,
Amber22 As Boolean,
Amber23 As Boolean,
Amber24 As Boolean,
Amber25 As Boolean,
Amber26 As Boolean,
Amber27 As Boolean,
Amber28 As Boolean,
Amber29 As Boolean,
Amber30 As Boolean,
Green1 As Boolean,
Green2 As Boolean,
Green3 As Boolean,
Green4 As Boolean,
Green5 As Boolean,
Green6 As Boolean,
Green7 As Boolean,
Green8 As Boolean,
Green9 As Boolean,
Green10 As Boolean,
Green11 As Boolean,
Green12 As Boolean,
Green13 As Boolean,
Green14 As Boolean,
Green15 As Boolean,
Green16 As Boolean,
Green17 As Boolean,
Green18 As Boolean,
Green19 As Boolean,
Green20 As Boolean,
Green21 As Boolean) As String
    ''' <summary>
    ''' Filters by EntityKey and a String CustomerID, matching the other String-keyed GetAll
    ''' operations above.
    ''' </summary>
    <OperationContract()>
    Function GetAllTrafficLights(ByVal Token As String, ByVal EntityKey As String, ByVal CustomerID As String) As String

    ''' <summary>
    ''' Fetches one traffic-light record by its integer TrafficID.
    ''' </summary>
    <OperationContract()>
    Function GetSpecTrafficLight(ByVal Token As String, ByVal TrafficID As Integer) As String

    ''' <summary>
    ''' Same field list as InsertKPI except that Description takes the place of Email.
    ''' </summary>
    <OperationContract()>
    Function InsertBatteryLimit(ByVal Token As String, EntityKey As String, DocumentID As String, CustomerName As String, Description As String, DateCreated As Date, Originator As String) As String

    <OperationContract()>
    Function UpdateBatteryLimit(ByVal Token As String, ByVal BatteryID As Integer, EntityKey As String, DocumentID As String, CustomerName As String, Description As String, DateCreated As Date, Originator As String) As String
    <OperationContract()>
    Function GetAllBatteryLimits(ByVal Token As String, ByVal EntityKey As String, ByVal CustomerID As String) As String
    ''' <summary>
    ''' The key is named BatteryLimitID here but BatteryID in UpdateBatteryLimit; since parameter
    ''' names go on the wire, clients use each name exactly as declared.
    ''' </summary>
    <OperationContract()>
    Function GetSpecBatteryLimit(ByVal Token As String, ByVal BatteryLimitID As Integer) As String


    ''' <summary>
    ''' After the header fields come 75 separate Integer scores in three runs of 25: ScoreNow1 to
    ''' ScoreNow25, ScoreAim1 to ScoreAim25 and ScoreAim2M1 to ScoreAim2M25; adding a score or a run
    ''' changes the contract for every client.
    ''' </summary>
    <OperationContract()>
    Function InsertBrickwalling(ByVal Token As String, EntityKey As String, DocumentID As String, CustomerName As String, Description As String, DateCreated As Date, DoneBy As String, UpdatedBy As String, ScoreNow1 As Integer, ScoreNow2 As Integer, ScoreNow3 As Integer, ScoreNow4 As Integer, ScoreNow5 As Integer, ScoreNow6 As Integer, ScoreNow7 As Integer, ScoreNow8 As Integer, ScoreNow9 As Integer, ScoreNow10 As Integer, ScoreNow11 As Integer, ScoreNow12 As Integer, ScoreNow13 As Integer, ScoreNow14 As Integer, ScoreNow15 As Integer, ScoreNow16 As Integer, ScoreNow17 As Integer, ScoreNow18 As Integer, ScoreNow19 As Integer, ScoreNow20 As Integer, ScoreNow21 As Integer, ScoreNow22 As Integer, ScoreNow23 As Integer, ScoreNow24 As Integer, ScoreNow25 As Integer, ScoreAim1 As Integer, ScoreAim2 As Integer, ScoreAim3 As Integer, ScoreAim4 As Integer, ScoreAim5 As Integer, ScoreAim6 As Integer, ScoreAim7 As Integer, ScoreAim8 As Integer, ScoreAim9 As Integer, ScoreAim10 As Integer, ScoreAim11 As Integer, ScoreAim12 As Integer, ScoreAim13 As Integer, ScoreAim14 As Integer, ScoreAim15 As Integer, ScoreAim16 As Integer, ScoreAim17 As Integer, ScoreAim18 As Integer, ScoreAim19 As Integer, ScoreAim20 As Integer, ScoreAim21 As Integer, ScoreAim22 As Integer, ScoreAim23 As Integer, ScoreAim24 As Integer, ScoreAim25 As Integer, ScoreAim2M1 As Integer, ScoreAim2M2 As Integer, ScoreAim2M3 As Integer, ScoreAim2M4 As Integer, ScoreAim2M5 As Integer, ScoreAim2M6 As Integer, ScoreAim2M7 As Integer, ScoreAim2M8 As Integer, ScoreAim2M9 As Integer, ScoreAim2M10 As Integer, ScoreAim2M11 As Integer, ScoreAim2M12 As Integer, ScoreAim2M13 As Integer, ScoreAim2M14 As Integer, ScoreAim2M15 As Integer, ScoreAim2M16 As Integer, ScoreAim2M17 As Integer, ScoreAim2M18 As Integer, ScoreAim2M19 As Integer, ScoreAim2M20 As Integer, ScoreAim2M21 As Integer, ScoreAim2M22 As Integer, ScoreAim2M23 As Integer, ScoreAim2M24 As Integer, ScoreAim2M25 As Integer) As String

    ''' <summary>
    ''' Repeats the 75 scores of InsertBrickwalling exactly after the BrickID key, so the two
    ''' signatures have to change together.
    ''' </summary>
    <OperationContract()>
    Function UpdateBrickwalling(ByVal Token As String, ByVal BrickID As Integer, EntityKey As String, DocumentID As String, CustomerName As String, Description As String, DateCreated As Date, DoneBy As String, UpdatedBy As String, ScoreNow1 As Integer, ScoreNow2 As Integer, ScoreNow3 As Integer, ScoreNow4 As Integer, ScoreNow5 As Integer, ScoreNow6 As Integer, ScoreNow7 As Integer, ScoreNow8 As Integer, ScoreNow9 As Integer, ScoreNow10 As Integer, ScoreNow11 As Integer, ScoreNow12 As Integer, ScoreNow13 As Integer, ScoreNow14 As Integer, ScoreNow15 As Integer, ScoreNow16 As Integer, ScoreNow17 As Integer, ScoreNow18 As Integer, ScoreNow19 As Integer, ScoreNow20 As Integer, ScoreNow21 As Integer, ScoreNow22 As Integer, ScoreNow23 As Integer, ScoreNow24 As Integer, ScoreNow25 As Integer, ScoreAim1 As Integer, ScoreAim2 As Integer, ScoreAim3 As Integer, ScoreAim4 As Integer, ScoreAim5 As Integer, ScoreAim6 As Integer, ScoreAim7 As Integer, ScoreAim8 As Integer, ScoreAim9 As Integer, ScoreAim10 As Integer, ScoreAim11 As Integer, ScoreAim12 As Integer, ScoreAim13 As Integer, ScoreAim14 As Integer, ScoreAim15 As Integer, ScoreAim16 As Integer, ScoreAim17 As Integer, ScoreAim18 As Integer, ScoreAim19 As Integer, ScoreAim20 As Integer, ScoreAim21 As Integer, ScoreAim22 As Integer, ScoreAim23 As Integer, ScoreAim24 As Integer, ScoreAim25 As Integer, ScoreAim2M1 As Integer, ScoreAim2M2 As Integer, ScoreAim2M3 As Integer, ScoreAim2M4 As Integer, ScoreAim2M5 As Integer, ScoreAim2M6 As Integer, ScoreAim2M7 As Integer, ScoreAim2M8 As Integer, ScoreAim2M9 As Integer, ScoreAim2M10 As Integer, ScoreAim2M11 As Integer, ScoreAim2M12 As Integer, ScoreAim2M13 As Integer, ScoreAim2M14 As Integer, ScoreAim2M15 As Integer, ScoreAim2M16 As Integer, ScoreAim2M17 As Integer, ScoreAim2M18 As Integer, ScoreAim2M19 As Integer, ScoreAim2M20 As Integer, ScoreAim2M21 As Integer, ScoreAim2M22 As Integer, ScoreAim2M23 As Integer, ScoreAim2M24 As Integer, ScoreAim2M25 As Integer) As String
    <OperationContract()>
    Function GetAllBrickwallings(ByVal Token As String, ByVal EntityKey As String, ByVal CustomerID As String) As String

    <OperationContract()>
    Function GetSpecBrickwalling(ByVal Token As String, ByVal BrickID As Integer) As String

    ''' <summary>
    ''' The smallest record shape: EntityKey, DocumentID, CustomerName, DateCreated and Originator
    ''' only.
    ''' </summary>
    <OperationContract()>
    Function InsertPTO(ByVal Token As String, EntityKey As String, DocumentID As String, CustomerName As String, DateCreated As Date, Originator As String) As String

    <OperationContract()>
    Function UpdatePTO(ByVal Token As String, ByVal PTOID As Integer, EntityKey As String, DocumentID As String, CustomerName As String, DateCreated As Date, Originator As String) As String

    ''' <summary>
    ''' CustomerID is an Integer from this operation onward, so a client cannot send an empty
    ''' customer value as it could with the String form above.
    ''' </summary>
    <OperationContract()>
    Function GetAllPTO(ByVal Token As String, ByVal EntityKey As String, CustomerID As Integer) As String

    <OperationContract()>
    Function GetSpecPTO(ByVal Token As String, ByVal PTOID As Integer) As String


    ''' <summary>
    ''' ChecklistType is free text here, and nothing in this signature ties it to the list kept
    ''' through GetChecklistTypes and InsertChecklistType.
    ''' </summary>
    <OperationContract()>
    Function InsertChecklist(ByVal Token As String, EntityKey As String, DocumentID As String, CustomerName As String, DateCreated As Date, Originator As String, ChecklistType As String, Description As String) As String
    <OperationContract()>
    Function UpdateChecklist(ByVal Token As String, ByVal CheckID As Integer, EntityKey As String, DocumentID As String, CustomerName As String, DateCreated As Date, Originator As String, ChecklistType As String, Description As String) As String
    <OperationContract()>
    Function GetAllChecklist(ByVal Token As String, ByVal EntityKey As String, CustomerID As Integer) As String
    ''' <summary>
    ''' The key is named ChecklistID here but CheckID in UpdateChecklist, and clients must use each
    ''' name as declared.
    ''' </summary>
    <OperationContract()>
    Function GetSpecChecklist(ByVal Token As String, ByVal ChecklistID As Integer) As String

    ''' <summary>
    ''' Has no filter or key parameter, only the Token.
    ''' </summary>
    <OperationContract()>
    Function GetChecklistTypes(ByVal Token As String) As String

    ''' <summary>
    ''' Adds a type from its text alone; this contract declares no update or fetch-by-key operation
    ''' for checklist types.
    ''' </summary>
    <OperationContract()>
    Function InsertChecklistType(ByVal Token As String, Type As String) As String

    ''' <summary>
    ''' Unlike most records, SAR has no DocumentID: beside EntityKey it carries only Description,
    ''' CustomerName, DateCreated and Originator.
    ''' </summary>
    <OperationContract()>
    Function InsertSAR(ByVal Token As String, EntityKey As String, Description As String, CustomerName As String, DateCreated As Date, Originator As String) As String

    <OperationContract()>
    Function UpdateSAR(ByVal Token As String, ByVal SARID As Integer, EntityKey As String, Description As String, CustomerName As String, DateCreated As Date, Originator As String) As String

    <OperationContract()>
    Function GetAllSAR(ByVal Token As String, ByVal EntityKey As String, CustomerID As Integer) As String

    <OperationContract()>
    Function GetSpecSAR(ByVal Token As String, ByVal SARID As Integer) As String

    ''' <summary>
    ''' Description comes before DocumentID here, the reverse of InsertBatteryLimit, and
    ''' InsertTestWork and InsertVMPresentation use exactly this field list.
    ''' </summary>
    <OperationContract()>
    Function InsertSpotCheck(ByVal Token As String, EntityKey As String, Description As String, DocumentID As String, CustomerName As String, DateCreated As Date, Originator As String) As String

    <OperationContract()>
    Function UpdateSpotCheck(ByVal Token As String, ByVal SpotCheckID As Integer, EntityKey As String, Description As String, DocumentID As String, CustomerName As String, DateCreated As Date, Originator As String) As String

    <OperationContract()>
    Function GetAllSpotCheck(ByVal Token As String, ByVal EntityKey As String, CustomerID As Integer) As String

    <OperationContract()>
    Function GetSpecSpotCheck(ByVal Token As String, ByVal SpotCheckID As Integer) As String

    ''' <summary>
    ''' Carries no customer name or DocumentID but SalesPerson, Product and an Integer ProductID,
    ''' then 36 Strings, three per month from JanF, JanA and JanB to DecF, DecA and DecB; as
    ''' Strings, the monthly figures are not checked as numbers by the contract.
    ''' </summary>
    <OperationContract()>
    Function InsertSaleForecast(ByVal Token As String, EntityKey As String, SalesPerson As String, Product As String, DateCreated As Date, Originator As String, ProductID As Integer, JanF As String, JanA As String, JanB As String, FebF As String, FebA As String, FebB As String, MarF As String, MarA As String, MarB As String, AprF As String, AprA As String, AprB As String, MayF As String, MayA As String, MayB As String, JunF As String, JunA As String, JunB As String, JulF As String, JulA As String, JulB As String, AugF As String, AugA As String, AugB As String, SepF As String, SepA As String, SepB As String, OctF As String, OctA As String, OctB As String, NovF As String, NovA As String, NovB As String, DecF As String, DecA As String, DecB As String) As String

    ''' <summary>
    ''' Repeats the 36 monthly values after the SaleID key, which GetSpecSaleForecast also takes.
    ''' </summary>
    <OperationContract()>
    Function UpdateSaleForecast(ByVal Token As String, ByVal SaleID As Integer, EntityKey As String, SalesPerson As String, Product As String, DateCreated As Date, Originator As String, ProductID As Integer, JanF As String, JanA As String, JanB As String, FebF As String, FebA As String, FebB As String, MarF As String, MarA As String, MarB As String, AprF As String, AprA As String, AprB As String, MayF As String, MayA As String, MayB As String, JunF As String, JunA As String, JunB As String, JulF As String, JulA As String, JulB As String, AugF As String, AugA As String, AugB As String, SepF As String, SepA As String, SepB As String, OctF As String, OctA As String, OctB As String, NovF As String, NovA As String, NovB As String, DecF As String, DecA As String, DecB As String) As String

    ''' <summary>
    ''' Filters by CustomerID although the forecast fields include no customer field; how the two
    ''' relate is left to the implementation.
    ''' </summary>
    <OperationContract()>
    Function GetAllSaleForecast(ByVal Token As String, ByVal EntityKey As String, CustomerID As Integer) As String

    <OperationContract()>
    Function GetSpecSaleForecast(ByVal Token As String, ByVal SaleID As Integer) As String


    ''' <summary>
    ''' Same field list and order as InsertSpotCheck.
    ''' </summary>
    <OperationContract()>
    Function InsertTestWork(ByVal Token As String, EntityKey As String, Description As String, DocumentID As String, CustomerName As String, DateCreated As Date, Originator As String) As String

    <OperationContract()>
    Function UpdateTestWork(ByVal Token As String, ByVal TestID As Integer, EntityKey As String, Description As String, DocumentID As String, CustomerName As String, DateCreated As Date, Originator As String) As String

    <OperationContract()>
    Function GetAllTestWork(ByVal Token As String, ByVal EntityKey As String, CustomerID As Integer) As String

    <OperationContract()>
    Function GetSpecTestWork(ByVal Token As String, ByVal TestID As Integer) As String

    ''' <summary>
    ''' Same field list and order as InsertSpotCheck and InsertTestWork, keyed by VMPresID for
    ''' update and fetch.
    ''' </summary>
    <OperationContract()>
    Function InsertVMPresentation(ByVal Token As String, EntityKey As String, Description As String, DocumentID As String, CustomerName As String, DateCreated As Date, Originator As String) As String
    <OperationContract()>
    Function UpdateVMPresentation(ByVal Token As String, ByVal VMPresID As Integer, EntityKey As String, Description As String, DocumentID As String, CustomerName As String, DateCreated As Date, Originator As String) As String
    <OperationContract()>
    Function GetAllVMPresentation(ByVal Token As String, ByVal EntityKey As String, CustomerID As Integer) As String
    <OperationContract()>
    Function GetSpecVMPresentation(ByVal Token As String, ByVal VMPresID As Integer) As String

    ''' <summary>
    ''' Unlike the other flat record inserts there is no DateCreated; DatePicked is the only Date
    ''' and is required, while Completed is a String, as it is in GetAllSample's filter.
    ''' </summary>
    <OperationContract()>
    Function InsertSample(ByVal Token As String, EntityKey As String, ReportName As String, RequestOrigin As String, Customer As String, ContactPerson As String, Products As String, Quantities As String, Comments As String, Delivery As String, Instructions As String, ReasonForSample As String, RequestedBy As String, AdditionalInfo As String, SamplePickedBy As String, DatePicked As Date, SendorCollect As String, SentTo As String, Message As String, Completed As String) As String

    <OperationContract()>
    Function UpdateSample(ByVal Token As String, ByVal SampleID As Integer, EntityKey As String, ReportName As String, RequestOrigin As String, Customer As String, ContactPerson As String, Products As String, Quantities As String, Comments As String, Delivery As String, Instructions As String, ReasonForSample As String, RequestedBy As String, AdditionalInfo As String, SamplePickedBy As String, DatePicked As Date, SendorCollect As String, SentTo As String, Message As String, Completed As String) As String

    <OperationContract()>
    Function GetAllSample(ByVal Token As String, ByVal EntityKey As String, CustomerID As Integer, Completed As String) As String
    <OperationContract()>
    Function GetSpecSample(ByVal Token As String, ByVal SampleID As Integer) As String

    ''' <summary>
    ''' A complaint arrives as a single Complaints.ComplaintData argument rather than a flat
    ''' parameter list, so its fields change in that type and not in this signature.
    ''' </summary>
    <OperationContract()>
    Function InsertComplaint(ByVal Token As String, complaint As Complaints.ComplaintData) As String

    ''' <summary>
    ''' Takes no separate key, unlike every other Update here, so anything identifying the row can
    ''' only arrive inside the complaint argument.
    ''' </summary>
    <OperationContract()>
    Function UpdateComplaint(ByVal Token As String, complaint As Complaints.ComplaintData) As String

    ''' <summary>
    ''' Takes two String filters, Completed and Blank, beside EntityKey and the Integer CustomerID.
    ''' </summary>
    <OperationContract()>
    Function GetAllComplaint(ByVal Token As String, ByVal EntityKey As String, CustomerID As Integer, Completed As String, Blank As String) As String

    <OperationContract()>
    Function GetSpecComplaint(ByVal Token As String, ByVal ComplaintID As Integer) As String
End Interface
