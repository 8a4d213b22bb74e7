''' <summary>
''' The service behind ICydanexCRM: each operation hands its arguments, less Token, to the data class
''' that holds that job and answers with its String, or with the JSON text of its DataSet. Token is
''' taken and not checked, as in EmailWcfService.
''' </summary>
Public Class CydanexCRM
    Implements ICydanexCRM

    ''' <summary>
    ''' AES with the CryptoKey setting; the text is Base64 of the random IV followed by the cipher.
    ''' </summary>
    Public Class CryptoHelper
        ''' <summary>
        ''' Read once, the first time CryptoHelper is used, and then shared by every Encrypt and
        ''' Decrypt call for the rest of the application's run. The setting must be Base64 of 16, 24
        ''' or 32 bytes, the AES key sizes. If the setting is missing or not valid Base64, this
        ''' initialiser throws, and every later use of the type fails with a
        ''' TypeInitializationException. A key of the wrong length fails later, when a call assigns
        ''' Key. Changing the setting leaves all text encrypted under the old key undecryptable.
        ''' </summary>
        Private Shared ReadOnly Key As Byte() = Convert.FromBase64String(ConfigurationManager.AppSettings("CryptoKey"))

        ''' <summary>
        ''' Each call gets a new random IV from Aes.Create, so the same text encrypted twice gives
        ''' different output; two results cannot be compared to tell whether their plain texts
        ''' match. EncryptCbc pads the UTF-8 bytes with PKCS7 up to the next multiple of 16 and
        ''' always adds at least one byte. For example, "hello" is 5 bytes, padded to 16; with the
        ''' 16-byte IV that makes 32 bytes, or 44 Base64 characters. A 16-byte text pads to 32,
        ''' giving 48 bytes and 64 characters. A null text makes GetBytes throw.
        ''' </summary>
        Public Shared Function Encrypt(ByVal PlainText As String) As String
            Using Cipher As Aes = Aes.Create()
                ' Only the key is assigned. The IV that Create generated is used for the
                ' encryption and is also the one written in front of the cipher, so the two always
                ' agree.
                Cipher.Key = Key
                ' The IV goes first so that Decrypt can split it off at a fixed 16-byte offset;
                ' any other layout would need Decrypt to change with it.
                Return Convert.ToBase64String(Cipher.IV.Concat(Cipher.EncryptCbc(Encoding.UTF8.GetBytes(PlainText), Cipher.IV)).ToArray())
            End Using
        End Function

        ''' <summary>
        ''' Reverses Encrypt with the same configured key and removes the PKCS7 padding. Text that
        ''' is not valid Base64 throws a FormatException. Data shorter than 16 bytes gives an IV of
        ''' the wrong length, and a cipher part whose length is not a multiple of 16 also makes
        ''' DecryptCbc throw. A different key or altered bytes usually fail the padding check with a
        ''' CryptographicException, but can instead return wrong text.
        ''' </summary>
        Public Shared Function Decrypt(ByVal CipherText As String) As String
            Dim Data As Byte() = Convert.FromBase64String(CipherText)
            Using Cipher As Aes = Aes.Create()
                Cipher.Key = Key
                ' 16 is the AES block size and the IV length that Encrypt writes, so Skip and Take
                ' must both use it. For example, a 44-character text decodes to 32 bytes: a
                ' 16-byte IV and one 16-byte block, which decrypts to at most 15 bytes of text.
                Return Encoding.UTF8.GetString(Cipher.DecryptCbc(Data.Skip(16).ToArray(), Data.Take(16).ToArray()))
            End Using
        End Function
    End Class

    ''' <summary>
    ''' No password is taken here; Users gets the profile fields in the order received, with
    ''' CustomerID as an Integer. Like every operation in this class, it makes a new data object for
    ''' this one call, so nothing is kept between requests.
    ''' </summary>
    Public Function RegisterUser(ByVal Token As String, ByVal EntityKey As String, ByVal CustomerID As Integer, ByVal Title As String, ByVal Name As String, ByVal Surname As String, ByVal Position As String, ByVal Country As String, ByVal SBU As String, ByVal Telephone As String, ByVal FaxCode As String, ByVal Email As String, ByVal Access As String) As String Implements ICydanexCRM.RegisterUser
        Return New Users().RegisterUser(EntityKey, CustomerID, Title, Name, Surname, Position, Country, SBU, Telephone, FaxCode, Email, Access)
    End Function

    ''' <summary>
    ''' Password goes through CryptoHelper before Users sees it, so Users receives only the Base64
    ''' IV-plus-cipher text. Because the IV is random, that text differs on each update even when
    ''' the password is unchanged. A null Password throws inside Encrypt before Users is reached, so
    ''' callers must supply one on every update. This is the only operation here that uses
    ''' CryptoHelper, so a bad CryptoKey setting makes it fail while the others keep working.
    ''' </summary>
    Public Function UpdateUser(ByVal Token As String, ByVal UserID As Integer, ByVal EntityKey As String, ByVal CustomerID As Integer, ByVal Title As String, ByVal Name As String, ByVal Surname As String, ByVal Position As String, ByVal Country As String, ByVal SBU As String, ByVal Telephone As String, ByVal FaxCode As String, ByVal Email As String, ByVal Access As String, ByVal Password As String, ByVal Accepted As Boolean, ByVal LastLoggedIn As Date) As String Implements ICydanexCRM.UpdateUser
        Return New Users().UpdateUser(UserID, EntityKey, CustomerID, Title, Name, Surname, Position, Country, SBU, Telephone, FaxCode, Email, Access, CryptoHelper.Encrypt(Password), Accepted, LastLoggedIn)
    End Function

    ''' <summary>
    ''' Changes only the last-login time, so it can run after a sign-in without resending the
    ''' profile and password that UpdateUser requires.
    ''' </summary>
    Public Function UpdateUserLastLoggedIn(ByVal Token As String, ByVal UserID As Integer, ByVal LastLoggedIn As Date) As String Implements ICydanexCRM.UpdateUserLastLoggedIn
        Return New Users().UpdateUserLastLoggedIn(UserID, LastLoggedIn)
    End Function

    ''' <summary>
    ''' Newtonsoft writes a DataSet as one JSON object keyed by table name, each key holding an
    ''' array of row objects. For example, a set with one table named Table and two rows becomes
    ''' {"Table":[{...},{...}]}. Clients must read the rows under that table name, which the data
    ''' class decides. If Users returns Nothing, the text is "null". SearchString, Accepted and
    ''' Filter pass through unchanged.
    ''' </summary>
    Public Function GetAllUsers(ByVal Token As String, ByVal SearchString As String, ByVal Accepted As Boolean, ByVal Filter As Boolean) As String Implements ICydanexCRM.GetAllUsers
        Return JsonConvert.SerializeObject(New Users().GetAllUsers(SearchString, Accepted, Filter))
    End Function

    ''' <summary>
    ''' The reply has the same table-keyed shape as GetAllUsers. When no row matches UserID and the
    ''' data class returns an empty table, the reply holds an empty array under that table's name.
    ''' </summary>
    Public Function GetSpecUser(ByVal Token As String, ByVal UserID As Integer) As String Implements ICydanexCRM.GetSpecUser
        Return JsonConvert.SerializeObject(New Users().GetSpecUser(UserID))
    End Function

    ''' <summary>
    ''' Email and Password reach Users exactly as sent; this operation does not call CryptoHelper.
    ''' Because Encrypt's output varies with its random IV, any check against a stored value has to
    ''' decrypt it rather than re-encrypt the password and compare.
    ''' </summary>
    Public Function AuthenticateUser(ByVal Token As String, ByVal Email As String, ByVal Password As String) As String Implements ICydanexCRM.AuthenticateUser
        Return New Users().AuthenticateUser(Email, Password)
    End Function

    ''' <summary>
    ''' All 22 customer fields are Strings, including OnHold and Contract, so no conversion happens
    ''' here; they are forwarded by position. A new field must go in at the same position in
    ''' ICydanexCRM, here and in Customers. Parameters written without ByVal are still passed by
    ''' value, as that is VB's default.
    ''' </summary>
    Public Function InsertCustomer(ByVal Token As String, EntityName As String, EntityType As String, EntityNumber As String, Branches As String, Street As String, Suburb As String, Town As String, Province As String, Country As String, PostalBoxNumber As String, PostalDistrict As String, TelNumber As String, PostalCountry As String, Website As String, FaxAdress As String, MarketSegment As String, Industry As String, ProductSold As String, ProductsBought As String, SalesPerson As String, OnHold As String, Contract As String) As String Implements ICydanexCRM.InsertCustomer
        Return New Customers().InsertCustomer(EntityName, EntityType, EntityNumber, Branches, Street, Suburb, Town, Province, Country, PostalBoxNumber, PostalDistrict, TelNumber, PostalCountry, Website, FaxAdress, MarketSegment, Industry, ProductSold, ProductsBought, SalesPerson, OnHold, Contract)
    End Function

    ''' <summary>
    ''' Takes the same 22 fields as InsertCustomer, preceded by CustomerID, so the two lists must
    ''' change in step.
    ''' </summary>
    Public Function UpdateCustomer(ByVal Token As String, CustomerID As Integer, EntityName As String, EntityType As String, EntityNumber As String, Branches As String, Street As String, Suburb As String, Town As String, Province As String, Country As String, PostalBoxNumber As String, PostalDistrict As String, TelNumber As String, PostalCountry As String, Website As String, FaxAdress As String, MarketSegment As String, Industry As String, ProductSold As String, ProductsBought As String, SalesPerson As String, OnHold As String, Contract As String) As String Implements ICydanexCRM.UpdateCustomer
        Return New Customers().UpdateCustomer(CustomerID, EntityName, EntityType, EntityNumber, Branches, Street, Suburb, Town, Province, Country, PostalBoxNumber, PostalDistrict, TelNumber, PostalCountry, Website, FaxAdress, MarketSegment, Industry, ProductSold, ProductsBought, SalesPerson, OnHold, Contract)
    End Function

    ''' <summary>
    ''' The JSON has the same table-keyed shape as the user queries, so clients read the customer
    ''' row from under the table name that Customers gives.
    ''' </summary>
    Public Function GetSpecCustomer(ByVal Token As String, ByVal CustomerID As Integer) As String Implements ICydanexCRM.GetSpecCustomer
        Return JsonConvert.SerializeObject(New Customers().GetSpecCustomer(CustomerID))
    End Function

    ''' <summary>
    ''' Customers can be filtered only by SearchString; there are no Accepted or Filter flags as
    ''' there are for users.
    ''' </summary>
    Public Function GetAllCustomers(ByVal Token As String, ByVal SearchString As String) As String Implements ICydanexCRM.GetAllCustomers
        Return JsonConvert.SerializeObject(New Customers().GetAllCustomers(SearchString))
    End Function

    ''' <summary>
    ''' DateCreated is a value the caller supplies, not a time stamped by this method. Because Date
    ''' is a value type, it always carries some value.
    ''' </summary>
    Public Function InsertKPI(ByVal Token As String, ByVal EntityKey As String, DocumentID As String, CustomerName As String, Email As String, DateCreated As Date, Originator As String) As String Implements ICydanexCRM.InsertKPI
        Return New Correspondence().InsertKPI(EntityKey, DocumentID, CustomerName, Email, DateCreated, Originator)
    End Function

    ''' <summary>
    ''' KPIID comes first, followed by the six fields InsertKPI takes in the same order.
    ''' </summary>
    Public Function UpdateKPI(ByVal Token As String, ByVal KPIID As Integer, EntityKey As String, DocumentID As String, CustomerName As String, Email As String, DateCreated As Date, Originator As String) As String Implements ICydanexCRM.UpdateKPI
        Return New Correspondence().UpdateKPI(KPIID, EntityKey, DocumentID, CustomerName, Email, DateCreated, Originator)
    End Function

    ''' <summary>
    ''' CustomerID is a String here, as it is for documents, KAMs, traffic lights, battery limits
    ''' and brickwallings. The Safety, Operational, Technical, Samples and Complaints queries take
    ''' an Integer instead, so clients must send the matching type for each operation.
    ''' </summary>
    Public Function GetAllKPIs(ByVal Token As String, ByVal EntityKey As String, ByVal CustomerID As String) As String Implements ICydanexCRM.GetAllKPIs
        Return JsonConvert.SerializeObject(New Correspondence().GetAllKPI(EntityKey, CustomerID))
    End Function

    ''' <summary>
    ''' Like every single-record query here, it serialises whatever DataSet the data class returns,
    ''' so the row sits inside a table array rather than at the top level.
    ''' </summary>
    Public Function GetSpecKPI(ByVal Token As String, ByVal KPIID As Integer) As String Implements ICydanexCRM.GetSpecKPI
        Return JsonConvert.SerializeObject(New Correspondence().GetSpecKPI(KPIID))
    End Function

    ''' <summary>
    ''' Both DateCreated and DatePicked are Date values and cannot be Nothing. A VB Nothing assigned
    ''' to a Date becomes the type's minimum value, which is then forwarded like any other date.
    ''' </summary>
    Public Function InsertDocument(ByVal Token As String, ByVal EntityKey As String, DocumentID As String, CustomerName As String, ToCustomer As String, FromCustomer As String, DocumentationType As String, SiteName As String, DateCreated As Date, DatePicked As Date, Originator As String) As String Implements ICydanexCRM.InsertDocument
        Return New Correspondence().InsertDocument(EntityKey, DocumentID, CustomerName, ToCustomer, FromCustomer, DocumentationType, SiteName, DateCreated, DatePicked, Originator)
    End Function

    ''' <summary>
    ''' DocID selects the record; the other ten fields follow in the same order as InsertDocument.
    ''' </summary>
    Public Function UpdateDocument(ByVal Token As String, DocID As Integer, ByVal EntityKey As String, DocumentID As String, CustomerName As String, ToCustomer As String, FromCustomer As String, DocumentationType As String, SiteName As String, DateCreated As Date, DatePicked As Date, Originator As String) As String Implements ICydanexCRM.UpdateDocument
        Return New Correspondence().UpdateDocument(DocID, EntityKey, DocumentID, CustomerName, ToCustomer, FromCustomer, DocumentationType, SiteName, DateCreated, DatePicked, Originator)
    End Function

    ''' <summary>
    ''' EntityKey and the String CustomerID are forwarded unchanged as Correspondence's filter.
    ''' </summary>
    Public Function GetAllDocuments(ByVal Token As String, ByVal EntityKey As String, ByVal CustomerID As String) As String Implements ICydanexCRM.GetAllDocuments
        Return JsonConvert.SerializeObject(New Correspondence().GetAllDocuments(EntityKey, CustomerID))
    End Function

    ''' <summary>
    ''' DocID is the only argument forwarded; the reply has the usual table-keyed JSON shape.
    ''' </summary>
    Public Function GetSpecDocument(ByVal Token As String, ByVal DocID As Integer) As String Implements ICydanexCRM.GetSpecDocument
        Return JsonConvert.SerializeObject(New Correspondence().GetSpecDocument(DocID))
    End Function

    ''' <summary>
    ''' The five ratings are Integers, and nothing here checks their range, so any Integer value
    ''' reaches Correspondence. Unlike KPIs and documents, a KAM record carries no CustomerName.
    ''' </summary>
    Public Function InsertKAM(ByVal Token As String, EntityKey As String, DocumentID As String, LifeOfMine As Integer, PriceSensitivity As Integer, PotentialTurnover As Integer, Profitability As Integer, Margins As Integer, DateCreated As Date, UpdatedBy As String) As String Implements ICydanexCRM.InsertKAM
        Return New Correspondence().InsertKAM(EntityKey, DocumentID, LifeOfMine, PriceSensitivity, PotentialTurnover, Profitability, Margins, DateCreated, UpdatedBy)
    End Function

    ''' <summary>
    ''' KAMID comes first, followed by the nine fields InsertKAM takes in the same order.
    ''' </summary>
    Public Function UpdateKAM(ByVal Token As String, ByVal KAMID As Integer, EntityKey As String, DocumentID As String, LifeOfMine As Integer, PriceSensitivity As Integer, PotentialTurnover As Integer, Profitability As Integer, Margins As Integer, DateCreated As Date, UpdatedBy As String) As String Implements ICydanexCRM.UpdateKAM
        Return New Correspondence().UpdateKAM(KAMID, EntityKey, DocumentID, LifeOfMine, PriceSensitivity, PotentialTurnover, Profitability, Margins, DateCreated, UpdatedBy)
    End Function

    ''' <summary>
    ''' Returns the KAM records for EntityKey and CustomerID as table-keyed JSON.
    ''' </summary>
    Public Function GetAllKAMs(ByVal Token As String, ByVal EntityKey As String, ByVal CustomerID As String) As String Implements ICydanexCRM.GetAllKAMs
        Return JsonConvert.SerializeObject(New Correspondence().GetAllKAM(EntityKey, CustomerID))
    End Function

    ''' <summary>
    ''' KAMID is the only argument forwarded.
    ''' </summary>
    Public Function GetSpecKAM(ByVal Token As String, ByVal KAMID As Integer) As String Implements ICydanexCRM.GetSpecKAM
        Return JsonConvert.SerializeObject(New Correspondence().GetSpecKAM(KAMID))
    End Function

    ''' <summary>
    ''' After eight text and date fields come 64 Booleans: Red1 to Red13, Amber1 to Amber30, then
    ''' Green1 to Green21, all forwarded by position. Because they share a type, two swapped flags
    ''' would compile without warning, so this order must match Correspondence exactly. OverallLight
    ''' is a separate String and is not worked out from the flags here.
    ''' </summary>
    Public Function InsertTrafficLight(ByVal Token As String, EntityKey As String, DocumentID As String, EvaluationDoneBy As String, NextSession As Date, DateCreated As Date, UpdatedBy As String, Originator As String, OverallLight As String, Red1 As Boolean, Red2 As Boolean, Red3 As Boolean, Red4 As Boolean, Red5 As Boolean, Red6 As Boolean, Red7 As Boolean, Red8 As Boolean, Red9 As Boolean, Red10 As Boolean, Red11 As Boolean, Red12 As Boolean, Red13 As Boolean, Amber1 As Boolean, Amber2 As Boolean, Amber3 As Boolean, Amber4 As Boolean, Amber5 As Boolean, Amber6 As Boolean, Amber7 As Boolean, Amber8 As Boolean, Amber9 As Boolean, Amber10 As Boolean, Amber11 As Boolean, Amber12 As Boolean, Amber13 As Boolean, Amber14 As Boolean, Amber15 As Boolean, Amber16 As Boolean, Amber17 As Boolean, Amber18 As Boolean, Amber19 As Boolean, Amber20 As Boolean, Amber21 As Boolean, Amber22 As Boolean, Amber23 As Boolean, Amber24 As Boolean, Amber25 As Boolean, Amber26 As Boolean, Amber27 As Boolean, Amber28 As Boolean, Amber29 As Boolean, Amber30 As Boolean, Green1 As Boolean, Green2 As Boolean, Green3 As Boolean, Green4 As Boolean, Green5 As Boolean, Green6 As Boolean, Green7 As Boolean, Green8 As Boolean, Green9 As Boolean, Green10 As Boolean, Green11 As Boolean, Green12 As Boolean, Green13 As Boolean, Green14 As Boolean, Green15 As Boolean, Green16 As Boolean, Green17 As Boolean, Green18 As Boolean, Green19 As Boolean, Green20 As Boolean, Green21 As Boolean) As String Implements ICydanexCRM.InsertTrafficLight
        Return New Correspondence().InsertTrafficLight(EntityKey, DocumentID, EvaluationDoneBy, NextSession, DateCreated, UpdatedBy, Originator, OverallLight, Red1, Red2, Red3, Red4, Red5, Red6, Red7, Red8, Red9, Red10, Red11, Red12, Red13, Amber1, Amber2, Amber3, Amber4, Amber5, Amber6, Amber7, Amber8, Amber9, Amber10, Amber11, Amber12, Amber13, Amber14, Amber15, Amber16, Amber17, Amber18, Amber19, Amber20, Amber21, Amber22, Amber23, Amber24, Amber25, Amber26, Amber27, Amber28, Amber29, Amber30, Green1, Green2, Green3, Green4, Green5, Green6, Green7, Green8, Green9, Green10, Green11, Green12, Green13, Green14, Green15, Green16, Green17, Green18, Green19, Green20, Green21)
    End Function

    ''' <summary>
    ''' The plural operation maps to Correspondence's singular GetAllTrafficLight; CustomerID is a
    ''' String.
    ''' </summary>
    Public Function GetAllTrafficLights(ByVal Token As String, ByVal EntityKey As String, ByVal CustomerID As String) As String Implements ICydanexCRM.GetAllTrafficLights
        Return JsonConvert.SerializeObject(New Correspondence().GetAllTrafficLight(EntityKey, CustomerID))
    End Function

    ''' <summary>
    ''' TrafficID is the only argument forwarded.
    ''' </summary>
    Public Function GetSpecTrafficLight(ByVal Token As String, ByVal TrafficID As Integer) As String Implements ICydanexCRM.GetSpecTrafficLight
        Return JsonConvert.SerializeObject(New Correspondence().GetSpecTrafficLight(TrafficID))
    End Function

    ''' <summary>
    ''' Forwards the six battery-limit fields in the order received; DateCreated is supplied by the
    ''' caller.
    ''' </summary>
    Public Function InsertBatteryLimit(ByVal Token As String, EntityKey As String, DocumentID As String, CustomerName As String, Description As String, DateCreated As Date, Originator As String) As String Implements ICydanexCRM.InsertBatteryLimit
        Return New Correspondence().InsertBatteryLimit(EntityKey, DocumentID, CustomerName, Description, DateCreated, Originator)
    End Function

    ''' <summary>
    ''' BatteryID comes first, followed by the six fields InsertBatteryLimit takes.
    ''' </summary>
    Public Function UpdateBatteryLimit(ByVal Token As String, ByVal BatteryID As Integer, EntityKey As String, DocumentID As String, CustomerName As String, Description As String, DateCreated As Date, Originator As String) As String Implements ICydanexCRM.UpdateBatteryLimit
        Return New Correspondence().UpdateBatteryLimit(BatteryID, EntityKey, DocumentID, CustomerName, Description, DateCreated, Originator)
    End Function

    ''' <summary>
    ''' The plural operation maps to Correspondence's singular GetAllBatteryLimit.
    ''' </summary>
    Public Function GetAllBatteryLimits(ByVal Token As String, ByVal EntityKey As String, ByVal CustomerID As String) As String Implements ICydanexCRM.GetAllBatteryLimits
        Return JsonConvert.SerializeObject(New Correspondence().GetAllBatteryLimit(EntityKey, CustomerID))
    End Function

    ''' <summary>
    ''' BatteryLimitID is the only argument forwarded.
    ''' </summary>
    Public Function GetSpecBatteryLimit(ByVal Token As String, ByVal BatteryLimitID As Integer) As String Implements ICydanexCRM.GetSpecBatteryLimit
        Return JsonConvert.SerializeObject(New Correspondence().GetSpecBatteryLimit(BatteryLimitID))
    End Function

    ''' <summary>
    ''' Besides the text and date fields, it takes three groups of 25 Integer scores, 75 in all:
    ''' ScoreNow1 to 25, ScoreAim1 to 25 and ScoreAim2M1 to 25. They are forwarded by position, so
    ''' reordering them would compile silently, and nothing here checks their range.
    ''' </summary>
    Public Function InsertBrickwalling(ByVal Token As String, EntityKey As String, DocumentID As String, CustomerName As String, Description As String, DateCreated As Date, DoneBy As String, UpdatedBy As String, ScoreNow1 As Integer, ScoreNow2 As Integer, ScoreNow3 As Integer, ScoreNow4 As Integer, ScoreNow5 As Integer, ScoreNow6 As Integer, ScoreNow7 As Integer, ScoreNow8 As Integer, ScoreNow9 As Integer, ScoreNow10 As Integer, ScoreNow11 As Integer, ScoreNow12 As Integer, ScoreNow13 As Integer, ScoreNow14 As Integer, ScoreNow15 As Integer, ScoreNow16 As Integer, ScoreNow17 As Integer, ScoreNow18 As Integer, ScoreNow19 As Integer, ScoreNow20 As Integer, ScoreNow21 As Integer, ScoreNow22 As Integer, ScoreNow23 As Integer, ScoreNow24 As Integer, ScoreNow25 As Integer, ScoreAim1 As Integer, ScoreAim2 As Integer, ScoreAim3 As Integer, ScoreAim4 As Integer, ScoreAim5 As Integer, ScoreAim6 As Integer, ScoreAim7 As Integer, ScoreAim8 As Integer, ScoreAim9 As Integer, ScoreAim10 As Integer, ScoreAim11 As Integer, ScoreAim12 As Integer, ScoreAim13 As Integer, ScoreAim14 As Integer, ScoreAim15 As Integer, ScoreAim16 As Integer, ScoreAim17 As Integer, ScoreAim18 As Integer, ScoreAim19 As Integer, ScoreAim20 As Integer, ScoreAim21 As Integer, ScoreAim22 As Integer, ScoreAim23 As Integer, ScoreAim24 As Integer, ScoreAim25 As Integer, ScoreAim2M1 As Integer, ScoreAim2M2 As Integer, ScoreAim2M3 As Integer, ScoreAim2M4 As Integer, ScoreAim2M5 As Integer, ScoreAim2M6 As Integer, ScoreAim2M7 As Integer, ScoreAim2M8 As Integer, ScoreAim2M9 As Integer, ScoreAim2M10 As Integer, ScoreAim2M11 As Integer, ScoreAim2M12 As Integer, ScoreAim2M13 As Integer, ScoreAim2M14 As Integer, ScoreAim2M15 As Integer, ScoreAim2M16 As Integer, ScoreAim2M17 As Integer, ScoreAim2M18 As Integer, ScoreAim2M19 As Integer, ScoreAim2M20 As Integer, ScoreAim2M21 As Integer, ScoreAim2M22 As Integer, ScoreAim2M23 As Integer, ScoreAim2M24 As Integer, ScoreAim2M25 As Integer) As String Implements ICydanexCRM.InsertBrickwalling
        Return New Correspondence().InsertBrickwalling(EntityKey, DocumentID, CustomerName, Description, DoneBy, DateCreated, UpdatedBy, ScoreNow1, ScoreNow2, ScoreNow3, ScoreNow4, ScoreNow5, ScoreNow6, ScoreNow7, ScoreNow8, ScoreNow9, ScoreNow10, ScoreNow11, ScoreNow12, ScoreNow13, ScoreNow14, ScoreNow15, ScoreNow16, ScoreNow17, ScoreNow18, ScoreNow19, ScoreNow20, ScoreNow21, ScoreNow22, ScoreNow23, ScoreNow24, ScoreNow25, ScoreAim1, ScoreAim2, ScoreAim3, ScoreAim4, ScoreAim5, ScoreAim6, ScoreAim7, ScoreAim8, ScoreAim9, ScoreAim10, ScoreAim11, ScoreAim12, ScoreAim13, ScoreAim14, ScoreAim15, ScoreAim16, ScoreAim17, ScoreAim18, ScoreAim19, ScoreAim20, ScoreAim21, ScoreAim22, ScoreAim23, ScoreAim24, ScoreAim25, ScoreAim2M1, ScoreAim2M2, ScoreAim2M3, ScoreAim2M4, ScoreAim2M5, ScoreAim2M6, ScoreAim2M7, ScoreAim2M8, ScoreAim2M9, ScoreAim2M10, ScoreAim2M11, ScoreAim2M12, ScoreAim2M13, ScoreAim2M14, ScoreAim2M15, ScoreAim2M16, ScoreAim2M17, ScoreAim2M18, ScoreAim2M19, ScoreAim2M20, ScoreAim2M21, ScoreAim2M22, ScoreAim2M23, ScoreAim2M24, ScoreAim2M25)
    End Function

    ''' <summary>
    ''' BrickID comes first, followed by the descriptive fields and the same 75 scores in the same
    ''' group order.
    ''' </summary>
    Public Function UpdateBrickwalling(ByVal Token As String, ByVal BrickID As Integer, EntityKey As String, DocumentID As String, CustomerName As String, Description As String, DateCreated As Date, DoneBy As String, UpdatedBy As String, ScoreNow1 As Integer, ScoreNow2 As Integer, ScoreNow3 As Integer, ScoreNow4 As Integer, ScoreNow5 As Integer, ScoreNow6 As Integer, ScoreNow7 As Integer, ScoreNow8 As Integer, ScoreNow9 As Integer, ScoreNow10 As Integer, ScoreNow11 As Integer, ScoreNow12 As Integer, ScoreNow13 As Integer, ScoreNow14 As Integer, ScoreNow15 As Integer, ScoreNow16 As Integer, ScoreNow17 As Integer, ScoreNow18 As Integer, ScoreNow19 As Integer, ScoreNow20 As Integer, ScoreNow21 As Integer, ScoreNow22 As Integer, ScoreNow23 As Integer, ScoreNow24 As Integer, ScoreNow25 As Integer, ScoreAim1 As Integer, ScoreAim2 As Integer, ScoreAim3 As Integer, ScoreAim4 As Integer, ScoreAim5 As Integer, ScoreAim6 As Integer, ScoreAim7 As Integer, ScoreAim8 As Integer, ScoreAim9 As Integer, ScoreAim10 As Integer, ScoreAim11 As Integer, ScoreAim12 As Integer, ScoreAim13 As Integer, ScoreAim14 As Integer, ScoreAim15 As Integer, ScoreAim16 As Integer, ScoreAim17 As Integer, ScoreAim18 As Integer, ScoreAim19 As Integer, ScoreAim20 As Integer, ScoreAim21 As Integer, ScoreAim22 As Integer, ScoreAim23 As Integer, ScoreAim24 As Integer, ScoreAim25 As Integer, ScoreAim2M1 As Integer, ScoreAim2M2 As Integer, ScoreAim2M3 As Integer, ScoreAim2M4 As Integer, ScoreAim2M5 As Integer, ScoreAim2M6 As Integer, ScoreAim2M7 As Integer, ScoreAim2M8 As Integer, ScoreAim2M9 As Integer, ScoreAim2M10 As Integer, ScoreAim2M11 As Integer, ScoreAim2M12 As Integer, ScoreAim2M13 As Integer, ScoreAim2M14 As Integer, ScoreAim2M15 As Integer, ScoreAim2M16 As Integer, ScoreAim2M17 As Integer, ScoreAim2M18 As Integer, ScoreAim2M19 As Integer, ScoreAim2M20 As Integer, ScoreAim2M21 As Integer, ScoreAim2M22 As Integer, ScoreAim2M23 As Integer, ScoreAim2M24 As Integer, ScoreAim2M25 As Integer) As String Implements ICydanexCRM.UpdateBrickwalling
        Return New Correspondence().UpdateBrickwalling(BrickID, EntityKey, DocumentID, CustomerName, Description, DateCreated, DoneBy, UpdatedBy, ScoreNow1, ScoreNow2, ScoreNow3, ScoreNow4, ScoreNow5, ScoreNow6, ScoreNow7, ScoreNow8, ScoreNow9, ScoreNow10, ScoreNow11, ScoreNow12, ScoreNow13, ScoreNow14, ScoreNow15, ScoreNow16, ScoreNow17, ScoreNow18, ScoreNow19, ScoreNow20, ScoreNow21, ScoreNow22, ScoreNow23, ScoreNow24, ScoreNow25, ScoreAim1, ScoreAim2, ScoreAim3, ScoreAim4, ScoreAim5, ScoreAim6, ScoreAim7, ScoreAim8, ScoreAim9, ScoreAim10, ScoreAim11, ScoreAim12, ScoreAim13, ScoreAim14, ScoreAim15, ScoreAim16, ScoreAim17, ScoreAim18, ScoreAim19, ScoreAim20, ScoreAim21, ScoreAim22, ScoreAim23, ScoreAim24, ScoreAim25, ScoreAim2M1, ScoreAim2M2, ScoreAim2M3, ScoreAim2M4, ScoreAim2M5, ScoreAim2M6, ScoreAim2M7, ScoreAim2M8, ScoreAim2M9, ScoreAim2M10, ScoreAim2M11, ScoreAim2M12, ScoreAim2M13, ScoreAim2M14, ScoreAim2M15, ScoreAim2M16, ScoreAim2M17, ScoreAim2M18, ScoreAim2M19, ScoreAim2M20, ScoreAim2M21, ScoreAim2M22, ScoreAim2M23, ScoreAim2M24, ScoreAim2M25)
    End Function

    ''' <summary>
    ''' The plural operation maps to Correspondence's singular GetAllBrickwalling; CustomerID is a
    ''' String.
    ''' </summary>
    Public Function GetAllBrickwallings(ByVal Token As String, ByVal EntityKey As String, ByVal CustomerID As String) As String Implements ICydanexCRM.GetAllBrickwallings
        Return JsonConvert.SerializeObject(New Correspondence().GetAllBrickwalling(EntityKey, CustomerID))
    End Function

    ''' <summary>
    ''' BrickID is the only argument forwarded.
    ''' </summary>
    Public Function GetSpecBrickwalling(ByVal Token As String, ByVal BrickID As Integer) As String Implements ICydanexCRM.GetSpecBrickwalling
        Return JsonConvert.SerializeObject(New Correspondence().GetSpecBrickwalling(BrickID))
    End Function

    ''' <summary>
    ''' PTO records go to Safety rather than Correspondence, with five fields in the order received.
    ''' </summary>
    Public Function InsertPTO(ByVal Token As String, EntityKey As String, DocumentID As String, CustomerName As String, DateCreated As Date, Originator As String) As String Implements ICydanexCRM.InsertPTO
        Return New Safety().InsertPTO(EntityKey, DocumentID, CustomerName, DateCreated, Originator)
    End Function

    ''' <summary>
    ''' PTOID comes first, followed by InsertPTO's five fields.
    ''' </summary>
    Public Function UpdatePTO(ByVal Token As String, ByVal PTOID As Integer, EntityKey As String, DocumentID As String, CustomerName As String, DateCreated As Date, Originator As String) As String Implements ICydanexCRM.UpdatePTO
        Return New Safety().UpdatePTO(PTOID, EntityKey, DocumentID, CustomerName, DateCreated, Originator)
    End Function

    ''' <summary>
    ''' CustomerID is an Integer for this and the other Safety queries.
    ''' </summary>
    Public Function GetAllPTO(ByVal Token As String, ByVal EntityKey As String, CustomerID As Integer) As String Implements ICydanexCRM.GetAllPTO
        Return JsonConvert.SerializeObject(New Safety().GetAllPTO(EntityKey, CustomerID))
    End Function

    ''' <summary>
    ''' PTOID is the only argument forwarded.
    ''' </summary>
    Public Function GetSpecPTO(ByVal Token As String, ByVal PTOID As Integer) As String Implements ICydanexCRM.GetSpecPTO
        Return JsonConvert.SerializeObject(New Safety().GetSpecPTO(PTOID))
    End Function

    ''' <summary>
    ''' ChecklistType is free text. Nothing here checks it against the list that GetChecklistTypes
    ''' returns, so the client must keep the two consistent.
    ''' </summary>
    Public Function InsertChecklist(ByVal Token As String, EntityKey As String, DocumentID As String, CustomerName As String, DateCreated As Date, Originator As String, ChecklistType As String, Description As String) As String Implements ICydanexCRM.InsertChecklist
        Return New Safety().InsertChecklist(EntityKey, DocumentID, CustomerName, DateCreated, Originator, ChecklistType, Description)
    End Function

    ''' <summary>
    ''' CheckID comes first, followed by the seven fields InsertChecklist takes.
    ''' </summary>
    Public Function UpdateChecklist(ByVal Token As String, ByVal CheckID As Integer, EntityKey As String, DocumentID As String, CustomerName As String, DateCreated As Date, Originator As String, ChecklistType As String, Description As String) As String Implements ICydanexCRM.UpdateChecklist
        Return New Safety().UpdateChecklist(CheckID, EntityKey, DocumentID, CustomerName, DateCreated, Originator, ChecklistType, Description)
    End Function

    ''' <summary>
    ''' EntityKey and the Integer CustomerID are forwarded as Safety's filter.
    ''' </summary>
    Public Function GetAllChecklist(ByVal Token As String, ByVal EntityKey As String, CustomerID As Integer) As String Implements ICydanexCRM.GetAllChecklist
        Return JsonConvert.SerializeObject(New Safety().GetAllChecklist(EntityKey, CustomerID))
    End Function

    ''' <summary>
    ''' ChecklistID is the only argument forwarded.
    ''' </summary>
    Public Function GetSpecChecklist(ByVal Token As String, ByVal ChecklistID As Integer) As String Implements ICydanexCRM.GetSpecChecklist
        Return JsonConvert.SerializeObject(New Safety().GetSpecChecklist(ChecklistID))
    End Function

    ''' <summary>
    ''' Takes no filter, so every call asks Safety for the same full list.
    ''' </summary>
    Public Function GetChecklistTypes(ByVal Token As String) As String Implements ICydanexCRM.GetChecklistTypes
        Return JsonConvert.SerializeObject(New Safety().GetChecklistTypes())
    End Function

    ''' <summary>
    ''' Type is forwarded as received; nothing here looks for an existing type of the same name.
    ''' </summary>
    Public Function InsertChecklistType(ByVal Token As String, Type As String) As String Implements ICydanexCRM.InsertChecklistType
        Return New Safety().InsertChecklistType(Type)
    End Function

    ''' <summary>
    ''' Unlike the other Safety records, a SAR has no DocumentID, and Description comes second.
    ''' </summary>
    Public Function InsertSAR(ByVal Token As String, EntityKey As String, Description As String, CustomerName As String, DateCreated As Date, Originator As String) As String Implements ICydanexCRM.InsertSAR
        Return New Safety().InsertSAR(EntityKey, Description, CustomerName, DateCreated, Originator)
    End Function

    ''' <summary>
    ''' SARID comes first, followed by InsertSAR's five fields in the same order.
    ''' </summary>
    Public Function UpdateSAR(ByVal Token As String, ByVal SARID As Integer, EntityKey As String, Description As String, CustomerName As String, DateCreated As Date, Originator As String) As String Implements ICydanexCRM.UpdateSAR
        Return New Safety().UpdateSAR(SARID, EntityKey, Description, CustomerName, DateCreated, Originator)
    End Function

    ''' <summary>
    ''' Returns the SARs for EntityKey and the Integer CustomerID as table-keyed JSON.
    ''' </summary>
    Public Function GetAllSAR(ByVal Token As String, ByVal EntityKey As String, CustomerID As Integer) As String Implements ICydanexCRM.GetAllSAR
        Return JsonConvert.SerializeObject(New Safety().GetAllSAR(EntityKey, CustomerID))
    End Function

    ''' <summary>
    ''' SARID is the only argument forwarded.
    ''' </summary>
    Public Function GetSpecSAR(ByVal Token As String, ByVal SARID As Integer) As String Implements ICydanexCRM.GetSpecSAR
        Return JsonConvert.SerializeObject(New Safety().GetSpecSAR(SARID))
    End Function

    ''' <summary>
    ''' Spot checks go to Operational. Description comes before DocumentID here, the reverse of the
    ''' Correspondence records, so the two kinds of call must not be copied by position.
    ''' </summary>
    Public Function InsertSpotCheck(ByVal Token As String, EntityKey As String, Description As String, DocumentID As String, CustomerName As String, DateCreated As Date, Originator As String) As String Implements ICydanexCRM.InsertSpotCheck
        Return New Operational().InsertSpotCheck(EntityKey, Description, DocumentID, CustomerName, DateCreated, Originator)
    End Function

    ''' <summary>
    ''' SpotCheckID comes first, followed by InsertSpotCheck's six fields.
    ''' </summary>
    Public Function UpdateSpotCheck(ByVal Token As String, ByVal SpotCheckID As Integer, EntityKey As String, Description As String, DocumentID As String, CustomerName As String, DateCreated As Date, Originator As String) As String Implements ICydanexCRM.UpdateSpotCheck
        Return New Operational().UpdateSpotCheck(SpotCheckID, EntityKey, Description, DocumentID, CustomerName, DateCreated, Originator)
    End Function

    ''' <summary>
    ''' CustomerID is an Integer, as for the other Operational queries.
    ''' </summary>
    Public Function GetAllSpotCheck(ByVal Token As String, ByVal EntityKey As String, CustomerID As Integer) As String Implements ICydanexCRM.GetAllSpotCheck
        Return JsonConvert.SerializeObject(New Operational().GetAllSpotCheck(EntityKey, CustomerID))
    End Function

    ''' <summary>
    ''' SpotCheckID is the only argument forwarded.
    ''' </summary>
    Public Function GetSpecSpotCheck(ByVal Token As String, ByVal SpotCheckID As Integer) As String Implements ICydanexCRM.GetSpecSpotCheck
        Return JsonConvert.SerializeObject(New Operational().GetSpecSpotCheck(SpotCheckID))
    End Function

    ''' <summary>
    ''' The 36 monthly values are Strings, ordered January to December with F, A and B for each
    ''' month, so any numeric parsing is left to Operational. For example, MarA is the eighth of the
    ''' 36: three for January, three for February, then MarF seventh and MarA eighth. ProductID is
    ''' an Integer that travels alongside the Product text.
    ''' </summary>
    Public Function InsertSaleForecast(ByVal Token As String, EntityKey As String, SalesPerson As String, Product As String, DateCreated As Date, Originator As String, ProductID As Integer, JanF As String, JanA As String, JanB As String, FebF As String, FebA As String, FebB As String, MarF As String, MarA As String, MarB As String, AprF As String, AprA As String, AprB As String, MayF As String, MayA As String, MayB As String, JunF As String, JunA As String, JunB As String, JulF As String, JulA As String, JulB As String, AugF As String, AugA As String, AugB As String, SepF As String, SepA As String, SepB As String, OctF As String, OctA As String, OctB As String, NovF As String, NovA As String, NovB As String, DecF As String, DecA As String, DecB As String) As String Implements ICydanexCRM.InsertSaleForecast
        Return New Operational().InsertSaleForecast(EntityKey, SalesPerson, Product, DateCreated, Originator, ProductID, JanF, JanA, JanB, FebF, FebA, FebB, MarF, MarA, MarB, AprF, AprA, AprB, MayF, MayA, MayB, JunF, JunA, JunB, JulF, JulA, JulB, AugF, AugA, AugB, SepF, SepA, SepB, OctF, OctA, OctB, NovF, NovA, NovB, DecF, DecA, DecB)
    End Function

    ''' <summary>
    ''' SaleID comes first, followed by the same fields and 36 monthly values in
    ''' InsertSaleForecast's order.
    ''' </summary>
    Public Function UpdateSaleForecast(ByVal Token As String, ByVal SaleID As Integer, EntityKey As String, SalesPerson As String, Product As String, DateCreated As Date, Originator As String, ProductID As Integer, JanF As String, JanA As String, JanB As String, FebF As String, FebA As String, FebB As String, MarF As String, MarA As String, MarB As String, AprF As String, AprA As String, AprB As String, MayF As String, MayA As String, MayB As String, JunF As String, JunA As String, JunB As String, JulF As String, JulA As String, JulB As String, AugF As String, AugA As String, AugB As String, SepF As String, SepA As String, SepB As String, OctF As String, OctA As String, OctB As String, NovF As String, NovA As String, NovB As String, DecF As String, DecA As String, DecB As String) As String Implements ICydanexCRM.UpdateSaleForecast
        Return New Operational().UpdateSaleForecast(SaleID, EntityKey, SalesPerson, Product, DateCreated, Originator, ProductID, JanF, JanA, JanB, FebF, FebA, FebB, MarF, MarA, MarB, AprF, AprA, AprB, MayF, MayA, MayB, JunF, JunA, JunB, JulF, JulA, JulB, AugF, AugA, AugB, SepF, SepA, SepB, OctF, OctA, OctB, NovF, NovA, NovB, DecF, DecA, DecB)
    End Function

    ''' <summary>
    ''' Returns the forecasts for EntityKey and the Integer CustomerID as table-keyed JSON.
    ''' </summary>
    Public Function GetAllSaleForecast(ByVal Token As String, ByVal EntityKey As String, CustomerID As Integer) As String Implements ICydanexCRM.GetAllSaleForecast
        Return JsonConvert.SerializeObject(New Operational().GetAllSaleForecast(EntityKey, CustomerID))
    End Function

    ''' <summary>
    ''' SaleID is the only argument forwarded.
    ''' </summary>
    Public Function GetSpecSaleForecast(ByVal Token As String, ByVal SaleID As Integer) As String Implements ICydanexCRM.GetSpecSaleForecast
        Return JsonConvert.SerializeObject(New Operational().GetSpecSaleForecast(SaleID))
    End Function

    ''' <summary>
    ''' Test work goes to Technical, with Description before DocumentID as for spot checks.
    ''' </summary>
    Public Function InsertTestWork(ByVal Token As String, EntityKey As String, Description As String, DocumentID As String, CustomerName As String, DateCreated As Date, Originator As String) As String Implements ICydanexCRM.InsertTestWork
        Return New Technical().InsertTestWork(EntityKey, Description, DocumentID, CustomerName, DateCreated, Originator)
    End Function

    ''' <summary>
    ''' TestID comes first, followed by InsertTestWork's six fields.
    ''' </summary>
    Public Function UpdateTestWork(ByVal Token As String, ByVal TestID As Integer, EntityKey As String, Description As String, DocumentID As String, CustomerName As String, DateCreated As Date, Originator As String) As String Implements ICydanexCRM.UpdateTestWork
        Return New Technical().UpdateTestWork(TestID, EntityKey, Description, DocumentID, CustomerName, DateCreated, Originator)
    End Function

    ''' <summary>
    ''' CustomerID is an Integer for the Technical queries.
    ''' </summary>
    Public Function GetAllTestWork(ByVal Token As String, ByVal EntityKey As String, CustomerID As Integer) As String Implements ICydanexCRM.GetAllTestWork
        Return JsonConvert.SerializeObject(New Technical().GetAllTestWork(EntityKey, CustomerID))
    End Function

    ''' <summary>
    ''' TestID is the only argument forwarded.
    ''' </summary>
    Public Function GetSpecTestWork(ByVal Token As String, ByVal TestID As Integer) As String Implements ICydanexCRM.GetSpecTestWork
        Return JsonConvert.SerializeObject(New Technical().GetSpecTestWork(TestID))
    End Function

    ''' <summary>
    ''' Has the same six-field layout as InsertTestWork but is stored through Technical's
    ''' presentation method.
    ''' </summary>
    Public Function InsertVMPresentation(ByVal Token As String, EntityKey As String, Description As String, DocumentID As String, CustomerName As String, DateCreated As Date, Originator As String) As String Implements ICydanexCRM.InsertVMPresentation
        Return New Technical().InsertVMPresentation(EntityKey, Description, DocumentID, CustomerName, DateCreated, Originator)
    End Function

    ''' <summary>
    ''' VMPresID comes first, followed by InsertVMPresentation's six fields.
    ''' </summary>
    Public Function UpdateVMPresentation(ByVal Token As String, ByVal VMPresID As Integer, EntityKey As String, Description As String, DocumentID As String, CustomerName As String, DateCreated As Date, Originator As String) As String Implements ICydanexCRM.UpdateVMPresentation
        Return New Technical().UpdateVMPresentation(VMPresID, EntityKey, Description, DocumentID, CustomerName, DateCreated, Originator)
    End Function

    ''' <summary>
    ''' Returns the presentations for EntityKey and the Integer CustomerID as table-keyed JSON.
    ''' </summary>
    Public Function GetAllVMPresentation(ByVal Token As String, ByVal EntityKey As String, CustomerID As Integer) As String Implements ICydanexCRM.GetAllVMPresentation
        Return JsonConvert.SerializeObject(New Technical().GetAllVMPresentation(EntityKey, CustomerID))
    End Function

    ''' <summary>
    ''' VMPresID is the only argument forwarded.
    ''' </summary>
    Public Function GetSpecVMPresentation(ByVal Token As String, ByVal VMPresID As Integer) As String Implements ICydanexCRM.GetSpecVMPresentation
        Return JsonConvert.SerializeObject(New Technical().GetSpecVMPresentation(VMPresID))
    End Function

    ''' <summary>
    ''' Nineteen fields go to Samples by position. DatePicked is the only Date among them; Completed
    ''' and the rest are Strings, so any status values are whatever text the client sends.
    ''' </summary>
    Public Function InsertSample(ByVal Token As String, EntityKey As String, ReportName As String, RequestOrigin As String, Customer As String, ContactPerson As String, Products As String, Quantities As String, Comments As String, Delivery As String, Instructions As String, ReasonForSample As String, RequestedBy As String, AdditionalInfo As String, SamplePickedBy As String, DatePicked As Date, SendorCollect As String, SentTo As String, Message As String, Completed As String) As String Implements ICydanexCRM.InsertSample
        Return New Samples().InsertSample(EntityKey, ReportName, RequestOrigin, Customer, ContactPerson, Products, Quantities, Comments, Delivery, Instructions, ReasonForSample, RequestedBy, AdditionalInfo, SamplePickedBy, DatePicked, SendorCollect, SentTo, Message, Completed)
    End Function

    ''' <summary>
    ''' SampleID comes first, followed by the 19 fields in InsertSample's order.
    ''' </summary>
    Public Function UpdateSample(ByVal Token As String, ByVal SampleID As Integer, EntityKey As String, ReportName As String, RequestOrigin As String, Customer As String, ContactPerson As String, Products As String, Quantities As String, Comments As String, Delivery As String, Instructions As String, ReasonForSample As String, RequestedBy As String, AdditionalInfo As String, SamplePickedBy As String, DatePicked As Date, SendorCollect As String, SentTo As String, Message As String, Completed As String) As String Implements ICydanexCRM.UpdateSample
        Return New Samples().UpdateSample(SampleID, EntityKey, ReportName, RequestOrigin, Customer, ContactPerson, Products, Quantities, Comments, Delivery, Instructions, ReasonForSample, RequestedBy, AdditionalInfo, SamplePickedBy, DatePicked, SendorCollect, SentTo, Message, Completed)
    End Function

    ''' <summary>
    ''' Completed is a String forwarded as a filter next to EntityKey and the Integer CustomerID;
    ''' which values it accepts is decided by Samples.
    ''' </summary>
    Public Function GetAllSample(ByVal Token As String, ByVal EntityKey As String, CustomerID As Integer, Completed As String) As String Implements ICydanexCRM.GetAllSample
        Return JsonConvert.SerializeObject(New Samples().GetAllSample(EntityKey, CustomerID, Completed))
    End Function

    ''' <summary>
    ''' SampleID is the only argument forwarded.
    ''' </summary>
    Public Function GetSpecSample(ByVal Token As String, ByVal SampleID As Integer) As String Implements ICydanexCRM.GetSpecSample
        Return JsonConvert.SerializeObject(New Samples().GetSpecSample(SampleID))
    End Function

    ''' <summary>
    ''' Takes one ComplaintData object rather than separate fields, so the complaint's contract is
    ''' that object's members. If the request carries no complaint, Nothing is passed on to
    ''' Complaints.
    ''' </summary>
    Public Function InsertComplaint(ByVal Token As String, complaint As Complaints.ComplaintData) As String Implements ICydanexCRM.InsertComplaint
        Return New Complaints().InsertComplaint(complaint)
    End Function

    ''' <summary>
    ''' There is no separate ID parameter, so the object itself must identify which complaint to
    ''' update.
    ''' </summary>
    Public Function UpdateComplaint(ByVal Token As String, complaint As Complaints.ComplaintData) As String Implements ICydanexCRM.UpdateComplaint
        Return New Complaints().UpdateComplaint(complaint)
    End Function

    ''' <summary>
    ''' EntityKey, CustomerID and the Completed text are forwarded as the filter, as in
    ''' GetAllSample.
    ''' </summary>
    Public Function GetAllComplaint(ByVal Token As String, ByVal EntityKey As String, CustomerID As Integer, Completed As String, Blank As String) As String Implements ICydanexCRM.GetAllComplaint
        Return JsonConvert.SerializeObject(New Complaints().GetAllComplaint(EntityKey, CustomerID, Completed))
    End Function

    ''' <summary>
    ''' ComplaintID is the only argument forwarded; the reply has the same table-keyed JSON shape as
    ''' every other query here.
    ''' </summary>
    Public Function GetSpecComplaint(ByVal Token As String, ByVal ComplaintID As Integer) As String Implements ICydanexCRM.GetSpecComplaint
        Return JsonConvert.SerializeObject(New Complaints().GetSpecComplaint(ComplaintID))
    End Function
End Class
