''' <summary>
''' The storage objects that the validators return and the log rows they add to the caller's list.
''' Each class holds only the members the validators set.
''' </summary>
Namespace Global.ConversionStorage.Domain

    ''' <summary>
    ''' One entry per problem a validator reports, added to the list the caller passes in. The tests
    ''' show both category members as display text: ConversionSection holds names such as
    ''' "Documents", "Instruments" or "Lookups", and Type holds "Invalid Entry" or "Truncation",
    ''' with a space where the EventType member Invalid_Entry has an underscore.
    ''' </summary>
    Public Class ConversionLog
        Public Property DocNumber As String
        Public Property DocID As Integer
        ''' <summary>
        ''' The value as it was read, before any change: the unparsed "13/45/1999" for a bad date,
        ''' or the whole 55-character name when an instrument name is cut.
        ''' </summary>
        Public Property OriginalValue As String
        Public Property NewValue As String
        Public Property Exception As String
        Public Property InnerException As String
        Public Property Comment As String
        Public Property ConversionSection As String
        Public Property Type As String
    End Class

    ''' <summary>
    ''' Built by DocumentsValidator.Validate, which gives Nothing instead when no document number
    ''' was set.
    ''' </summary>
    Public Class Document
        Public Property DocNum As String
        ''' <summary>
        ''' Nullable: date text that does not parse, such as "13/45/1999", leaves it Nothing and
        ''' adds an Invalid Entry log.
        ''' </summary>
        Public Property DocDate As Date?
        ''' <summary>
        ''' Not nullable: when neither a date value nor date text is given, it becomes 1/1/1900
        ''' without a log entry.
        ''' </summary>
        Public Property RecDateTime As Date
        Public Property DeptID As Integer
        Public Property ReturnTo As String
        Public Property ReturnAddress1 As String
        Public Property ReturnAddress2 As String
        Public Property ReturnCity As String
        Public Property Pages As Integer
        Public Property ReceivedFrom As String
        ''' <summary>
        ''' When setDateReturned is given 1/1/1900, Nothing is stored here rather than that date.
        ''' </summary>
        Public Property DateReturned As Date?
        Public Property FileNumber As String
        Public Property UCCDesc As String
        Public Property CustID As Integer
        Public Property Consideration As Decimal
    End Class

    ''' <summary>
    ''' Ties a document to an instrument by id, and keeps Book and Page as text. The example calls
    ''' ValidateDocInstrument after setInstrumentName, which is given the open connection along with
    ''' the name.
    ''' </summary>
    Public Class DocumentInstrument
        Public Property DocumentId As Integer
        Public Property InstrumentId As Integer
        Public Property Book As String
        Public Property Page As String
        Public Property VolCert As String
    End Class

    ''' <summary>
    ''' The tests show that PageNumber may be 0 here, that a 31-character FileName is refused, and
    ''' that a negative listing id is refused.
    ''' </summary>
    Public Class HistoricalIndexImage
        Public Property HistoricalIndexListingID As Integer
        Public Property RelativePath As String
        Public Property FileName As String
        Public Property PageNumber As Integer
    End Class

    ''' <summary>
    ''' A 101-character Name is refused by the setter rather than cut.
    ''' </summary>
    Public Class HistoricalIndexListing
        Public Property Name As String
        Public Property ParentID As Integer
        Public Property Restricted As Boolean
    End Class

    ''' <summary>
    ''' ImagesValidator gives Nothing while the relative path is missing, even with the document,
    ''' page and file name set. A page of 0 or a negative document id is refused.
    ''' </summary>
    Public Class Image
        Public Property ID As Integer
        Public Property DocID As Integer
        Public Property FileName As String
        Public Property PageNumber As Integer
        Public Property RelativePath As String
    End Class

    ''' <summary>
    ''' Name is cut to 50 characters and Code to 15, and each cut adds a Truncation entry under the
    ''' Instruments section.
    ''' </summary>
    Public Class Instrument
        Public Property Name As String
        Public Property Code As String
    End Class

    ''' <summary>
    ''' The tests show Sec padded to two digits ("5" becomes "05"), while "123" for Sec and "1234"
    ''' for Block are refused. The block 1,2 and the lot 3-5 are copied as extra lines after the
    ''' existing Notes, while a lot of "7" adds nothing and leaves Notes as "" rather than Nothing.
    ''' Validate throws when no DocID is set.
    ''' </summary>
    Public Class Legal
        Public Property DocID As Integer
        Public Property AbstractNumber As Integer
        Public Property Block As String
        Public Property CityID As Integer
        Public Property Custom1 As String
        Public Property Custom2 As String
        Public Property Custom3 As String
        Public Property LegalCompare As Long
        Public Property LegalSort As Integer
        Public Property Legal As String
        Public Property Lot As String
        Public Property Notes As String
        Public Property Page As Integer
        Public Property Rge As String
        Public Property Sec As String
        Public Property SubdivisionID As Integer
        Public Property SurveyName As String
        Public Property Twp As String
    End Class

    ''' <summary>
    ''' PartyName is cut to 70 characters. PartyType holds a number: Grantee is stored as 2 and an
    ''' unset type as 1. A SortOrder of 0 is refused.
    ''' </summary>
    Public Class Party
        Public Property DocumentID As Integer
        Public Property PartyName As String
        Public Property PartyType As Integer
        Public Property SortOrder As Integer
    End Class

    ''' <summary>
    ''' State may not be empty, and an 11-character Zip is refused while "62701-1234" is kept.
    ''' </summary>
    Public Class PartyAddress
        Public Property PartyID As Integer
        Public Property Address1 As String
        Public Property Address2 As String
        Public Property City As String
        Public Property State As String
        Public Property Zip As String
    End Class

    ''' <summary>
    ''' An 11-character RelatedPage is refused. The validator gives Nothing until DocID is set, and
    ''' it refuses a DocID of 0.
    ''' </summary>
    Public Class RelatedDocument
        Public Property DocID As Integer
        Public Property RelatedDocID As Integer
        Public Property RelatedDocNumber As String
        Public Property RelatedBook As String
        Public Property RelatedPage As String
    End Class

    ''' <summary>
    ''' Name, Code and Description are cut to 70, 10 and 50 characters, and each cut is logged as
    ''' Truncation under the Lookups section.
    ''' </summary>
    Public Class Subdivision
        Public Property Name As String
        Public Property Code As String
        Public Property Description As String
    End Class

    ''' <summary>
    ''' CeremonyState, ResidenceState and MailToState hold integer ids, while MarriageParty.State
    ''' and MarriagePartyParent.State are text. AreApplicantsRelated, HadCounciling and
    ''' FiveDayWaiver are Integers, not Booleans.
    ''' </summary>
    Public Class MarriageLicense
        Public Property LicenseNumber As String
        Public Property DocID As Integer
        Public Property RecordedDocID As Integer
        Public Property ApplicationDate As Date?
        Public Property MarriageDate As Date?
        Public Property IssuedBy As Integer
        Public Property IssuedByTitle As String
        Public Property IssuedByCounty As String
        Public Property CeremonyType As String
        Public Property AreApplicantsRelated As Integer
        Public Property MaritalStatus As String
        Public Property HowRelated As String
        Public Property CeremonyCity As String
        Public Property CeremonyCounty As String
        Public Property CeremonyState As Integer
        Public Property ReturnedDate As Date?
        Public Property ReturnedBy As Integer
        Public Property ReturnedByTitle As String
        Public Property ResidenceStreet As String
        Public Property ResidenceCity As String
        Public Property ResidenceState As Integer
        Public Property ResidenceZip As String
        Public Property HadCounciling As Integer
        Public Property IssueDate As Date?
        Public Property MarriageLocation As String
        Public Property RecordedDate As Date?
        Public Property RecordedBy As Integer
        Public Property RecordeByTitle As String
        Public Property MailToStreet As String
        Public Property MailToCity As String
        Public Property MailToState As Integer
        Public Property MailToZip As String
        Public Property CeremonyPerformedBy As String
        Public Property FiveDayWaiver As Integer
        Public Property MarriageType As String
    End Class

    Public Class MarriageParty
        Public Property LicenseID As Integer
        Public Property Type As Integer
        Public Property FirstName As String
        Public Property MiddleName As String
        Public Property LastName As String
        Public Property MaidenName As String
        Public Property SSN As String
        Public Property Street As String
        Public Property City As String
        Public Property State As String
        Public Property Zip As String
        Public Property POB As Integer
        Public Property POBText As String
        ''' <summary>
        ''' DOB and DateEnded are not nullable, so when they are unset they read as Date.MinValue;
        ''' ApproximateEndDate is free text.
        ''' </summary>
        Public Property DOB As Date
        Public Property MarrigeCount As Integer
        Public Property DateEnded As Date
        Public Property Education As Integer
        Public Property College As Integer
        Public Property EndReasonID As Integer
        Public Property RaceID As Integer
        Public Property ProofTypeID As Integer
        Public Property BirthPlace As String
        Public Property CourtType As String
        Public Property PreviousMarriageLocation As String
        Public Property ResidenceCounty As String
        Public Property ProofDescription As String
        Public Property BirthName As String
        Public Property AltFirstName As String
        Public Property AltMiddleName As String
        Public Property AltLastName As String
        Public Property HasFelonyConviction As Boolean
        Public Property FelonyLocation As String
        Public Property ApproximateEndDate As String
        Public Property Suffix As String
    End Class

    Public Class MarriagePartyParent
        Public Property PartyID As Integer
        Public Property Type As Integer
        Public Property FirstName As String
        Public Property MiddleName As String
        Public Property LastName As String
        Public Property FullName As String
        Public Property MaidenName As String
        Public Property POB As Integer
        Public Property POBText As String
        Public Property Location As String
        Public Property Address As String
        Public Property City As String
        Public Property State As String
        Public Property Zip As String
    End Class

End Namespace
