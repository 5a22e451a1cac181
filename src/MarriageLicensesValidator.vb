Imports System.Data.SqlClient
''' <summary>
''' Gathers marriage license fields, mostly through length-checked setters, and Validate copies them
''' into a MarriageLicense. Clerk and state names become IDs through database lookups on the
''' caller's connection.
''' </summary>
Public Class MarriageLicensesValidator
    Private sLicenseNumber As String = String.Empty
    ''' <summary>
    ''' The dates are nullable, so a date that was never set reaches storage as Nothing instead of a
    ''' default date.
    ''' </summary>
    Private dtApplicationDate As Date? = Nothing
    Private dtMarriageDate As Date? = Nothing
    Private sIssuedBy As String = String.Empty
    Private iIssuedBy As Integer = 0
    Private sIssuedByTitle As String = String.Empty
    Private iPrintStats As Integer = 0
    Private iDocID As Integer = 0
    Private iReceiptID As Integer = 0
    Private sCeremonyType As String = String.Empty
    Private iAreApplicantsRelated As Integer = 0
    Private sMaritalStatus As String = String.Empty
    Private sHowRelated As String = String.Empty
    Private sCeremonyCity As String = String.Empty
    Private sCeremonyCounty As String = String.Empty
    Private sIssuedByCounty As String = String.Empty
    Private iRecordedDocID As Integer = 0
    Private sCeremonyState As String = String.Empty
    Private iCeremonyState As Integer = 0
    Private dtReturnedDate As Date? = Nothing
    Private sReturnedBy As String = String.Empty
    Private iReturnedBy As Integer = 0
    Private sReturnedByTitle As String = String.Empty
    Private sResidenceStreet As String = String.Empty
    Private sResidenceCity As String = String.Empty
    Private sResidenceState As String = String.Empty
    Private iResidenceState As Integer = 0
    Private sResidenceZip As String = String.Empty
    Private iHadCounceling As Integer = 0
    Private dtIssueDate As Date? = Nothing
    Private sMarriageLocation As String = String.Empty
    Private dtRecordedDate As Date? = Nothing
    Private sRecordedBy As String = String.Empty
    Private iRecordedBy As Integer = 0
    Private sRecordedByTitle As String = String.Empty
    Private sMailToStreet As String = String.Empty
    Private sMailToCity As String = String.Empty
    Private sMailToState As String = String.Empty
    Private iMailToState As Integer = 0
    Private sMailToZip As String = String.Empty
    Private sCeremonyPerformedBy As String = String.Empty
    Private iMarrigeType As Integer = 0
    Private sMarrigeType As String = String.Empty
    Private iFiveDayWaiver As Integer = 0


    Public Sub New()

    End Sub

    ''' <summary>
    ''' The argument must not be Nothing, because its Length is read first. A 21-character number
    ''' throws and leaves the stored value unchanged.
    ''' </summary>
    Public Sub setLicenseNumber(ByVal LicenseNumber As String)
        If LicenseNumber.Length > 20 Then
            Throw New ArgumentOutOfRangeException("LicenseNumber", "LicenseNumber must be 20 characters or fewer")
        End If
        sLicenseNumber = LicenseNumber
    End Sub

    Public Sub setApplicationDate(ByVal AppDate As Date)
        If Not IsNothing(AppDate) Then
            dtApplicationDate = AppDate
        End If
    End Sub

    Public Sub setMarrigeDate(ByVal MarriageDate As Date)
        If Not IsNothing(MarriageDate) Then
            dtMarriageDate = MarriageDate
        End If
    End Sub

    ''' <summary>
    ''' A null or empty name skips the lookup and leaves iIssuedBy at 0, so a blank clerk causes no
    ''' database call.
    ''' </summary>
    Public Sub setIssuedBy(ByVal IssuedBy As String, ByVal con As SqlConnection)
        If Not String.IsNullOrEmpty(IssuedBy) Then
            iIssuedBy = GetUserID(con, IssuedBy)
        End If
    End Sub

    ''' <summary>
    ''' Titles allow at most 150 characters. Nothing fails on the Length read, so callers pass empty
    ''' text for a missing title.
    ''' </summary>
    Public Sub setIssuedByTitle(ByVal Title As String)
        If Title.Length > 150 Then
            Throw New ArgumentOutOfRangeException("IssuedByTitle", "IssuedByTitle must be 150 characters or fewer")
        End If
        sIssuedByTitle = Title
    End Sub

    ''' <summary>
    ''' County allows 100 characters. As with the other length checks here, a Nothing argument fails
    ''' on Length.
    ''' </summary>
    Public Sub setIssuedByCounty(ByVal County As String)
        If County.Length > 100 Then
            Throw New ArgumentOutOfRangeException("IssuedByCounty", "IssuedByCounty must be 100 characters or fewer")
        End If
        sIssuedByCounty = County
    End Sub

    ''' <summary>
    ''' Zero is accepted and only negatives throw. The ID setters in the party validators reject
    ''' zero instead.
    ''' </summary>
    Public Sub setDocID(ByVal DocID As Integer)
        If DocID < 0 Then
            Throw New ArgumentOutOfRangeException("DocID", "DocID must be greater than or equal to zero")
        End If
        iDocID = DocID
    End Sub

    Public Sub setReceiptID(ByVal ReceiptID As Integer)
    End Sub

    Public Sub setCeremonyType(ByVal CeremonyType As String)
        If CeremonyType.Length > 50 Then
            Throw New ArgumentOutOfRangeException("CeremonyType", "CeremonyType must be 50 characters or fewer")
        End If
        sCeremonyType = CeremonyType
    End Sub

    Public Sub setAreApplicantsRelated(ByVal Rel As String)
        If Not String.IsNullOrEmpty(Rel) Then
            iAreApplicantsRelated = CInt(GetBool(Rel))
        End If
    End Sub

    Public Sub setMaritalStatus(ByVal Status As String)
        If Status.Length > 50 Then
            Throw New ArgumentOutOfRangeException("MaritalStatus", "MarritalStatus must be 50 characters or fewer")
        End If
        sMaritalStatus = Status
    End Sub

    Public Sub setHowRelated(ByVal HowRel As String)
        sHowRelated = HowRel
    End Sub

    Public Sub setCeremonyCity(ByVal City As String)
        sCeremonyCity = City
    End Sub

    Public Sub setCeremonyCounty(ByVal County As String)
        sCeremonyCounty = County
    End Sub

    Public Sub setRecordedDocID(ByVal RecID As Integer)
        iRecordedDocID = RecID
    End Sub

    ''' <summary>
    ''' Blank state text skips the lookup and leaves iCeremonyState at 0.
    ''' </summary>
    Public Sub setCeremonyState(ByVal State As String, ByVal con As SqlConnection)
        If Not String.IsNullOrEmpty(State) Then
            iCeremonyState = GetStateID(con, State)
        End If
    End Sub

    Public Sub setReturnedDate(ByVal ReturnedDate As Date)
        If Not IsNothing(ReturnedDate) Then
            dtReturnedDate = ReturnedDate
        End If
    End Sub

    ''' <summary>
    ''' A blank name skips the lookup and keeps iReturnedBy at 0.
    ''' </summary>
    Public Sub setReturnedBy(ByVal ReturnedBy As String, ByVal con As SqlConnection)
        If Not String.IsNullOrEmpty(ReturnedBy) Then
            iReturnedBy = GetUserID(con, ReturnedBy)
        End If
    End Sub

    Public Sub setReturnedByTitle(ByVal Title As String)
        If Title.Length > 150 Then
            Throw New ArgumentOutOfRangeException("ReturnedByTitle", "ReturnedByTitle must be 150 characters or fewer")
        End If
        sReturnedByTitle = Title
    End Sub

    ''' <summary>
    ''' Residence and mail-to street and city fields allow 250 characters, and the zip fields allow
    ''' 20.
    ''' </summary>
    Public Sub setResidenceStreet(ByVal Street As String)
        If Street.Length > 250 Then
            Throw New ArgumentOutOfRangeException("ResidenceStreet", "ResidenceStreet must be 250 characters or fewer")
        End If
        sResidenceStreet = Street
    End Sub

    Public Sub setResidenceCity(ByVal City As String)
        If City.Length > 250 Then
            Throw New ArgumentOutOfRangeException("ResidenceCity", "ResidenceCity must be 250 characters or fewer")
        End If
        sResidenceCity = City
    End Sub

    Public Sub setResidenceState(ByVal ST As String, ByVal con As SqlConnection)
        If Not String.IsNullOrEmpty(ST) Then
            iResidenceState = GetStateID(con, ST)
        End If
    End Sub

    Public Sub setResidenceZip(ByVal Zip As String)
        If Zip.Length > 20 Then
            Throw New ArgumentOutOfRangeException("ResidenceZip", "ResidenceZip must be 20 charaters or fewer")
        End If
        sResidenceZip = Zip
    End Sub

    Public Sub setHadCounceling(ByVal HadCounceling As String)
        If Not String.IsNullOrEmpty(HadCounceling) Then
            iHadCounceling = CInt(GetBool(HadCounceling))
        End If
    End Sub

    Public Sub setIssueDate(ByVal IssueDate As Date)
        If Not IsNothing(IssueDate) Then
            dtIssueDate = IssueDate
        End If
    End Sub

    Public Sub setMarriageLocation(ByVal Location As String)
        If Location.Length > 100 Then
            Throw New ArgumentOutOfRangeException("MarriageLocation", "MarriageLocation must be 100 characters or fewer")
        End If
        sMarriageLocation = Location
    End Sub

    Public Sub setRecordedDate(ByVal RecordedDate As Date)
        If Not IsNothing(RecordedDate) Then
            dtRecordedDate = RecordedDate
        End If
    End Sub

    Public Sub setRecordedBy(ByVal RecordedBy As String, ByVal con As SqlConnection)
        If Not String.IsNullOrEmpty(RecordedBy) Then
            iRecordedBy = GetUserID(con, RecordedBy)
        End If
    End Sub

    Public Sub setRecordedByTitle(ByVal Title As String)
        If Title.Length > 150 Then
            Throw New ArgumentOutOfRangeException("RecordedByTitle", "RecordedByTitle must be 150 characters or fewer")
        End If
        sRecordedByTitle = Title
    End Sub

    Public Sub setMailToStreet(ByVal Street As String)
        If Street.Length > 250 Then
            Throw New ArgumentOutOfRangeException("MailToStreet", "MailToStreet must be 250 characters or fewer")
        End If
        sMailToStreet = Street
    End Sub

    Public Sub setMailToCity(ByVal City As String)
        If City.Length > 250 Then
            Throw New ArgumentOutOfRangeException("MailToCity", "MailToCity must be 250 characters or fewer")
        End If
        sMailToCity = City
    End Sub

    ''' <summary>
    ''' Blank text leaves iMailToState at 0 without touching the database.
    ''' </summary>
    Public Sub setMailToState(ByVal ST As String, ByVal con As SqlConnection)
        If Not String.IsNullOrEmpty(ST) Then
            iMailToState = GetStateID(con, ST)
        End If
    End Sub

    Public Sub setMailToZip(ByVal Zip As String)
        If Zip.Length > 20 Then
            Throw New ArgumentOutOfRangeException("MailToZip", "MailToZip must be 20 characters or fewer")
        End If
        sMailToZip = Zip
    End Sub

    ''' <summary>
    ''' The officiant is stored as free text up to 150 characters, with no user lookup, unlike the
    ''' clerk fields.
    ''' </summary>
    Public Sub setCeremonyPerformedBy(ByVal PerformedBy As String)
        If PerformedBy.Length > 150 Then
            Throw New ArgumentOutOfRangeException("CeremonyPerformedBy", "CeremonyPerformedBy must be 150 characters or fewer")
        End If
        sCeremonyPerformedBy = PerformedBy
    End Sub

    Public Sub setMarriageType(ByVal Type As String)
        sMarrigeType = Type
    End Sub

    Public Sub setFiveDayWaiver(ByVal Value As String)
        If Not String.IsNullOrEmpty(Value) Then
            iFiveDayWaiver = CInt(GetBool(Value))
        End If
    End Sub

    Public Function Validate() As ConversionStorage.Domain.MarriageLicense
        ' FYI, it would be better to perform all your validations in your setter methods! 
        ' That's why they are called that -- because any attempt to set them to invalid value 
        ' would fail at the time they are set.
        Dim toReturn As New ConversionStorage.Domain.MarriageLicense

        ' Validate performs no checks of its own. Each field holds whatever its setter accepted,
        ' or its default if the setter never ran.
        toReturn.LicenseNumber = sLicenseNumber
        toReturn.DocID = iDocID
        toReturn.RecordedDocID = iRecordedDocID
        toReturn.ApplicationDate = dtApplicationDate
        toReturn.MarriageDate = dtMarriageDate

        ' IDs from skipped lookups arrive as 0, and dates whose setter never ran arrive as
        ' Nothing.
        toReturn.IssuedBy = iIssuedBy
        toReturn.IssuedByTitle = sIssuedByTitle
        toReturn.IssuedByCounty = sIssuedByCounty
        toReturn.CeremonyType = sCeremonyType
        toReturn.AreApplicantsRelated = iAreApplicantsRelated
        toReturn.MaritalStatus = sMaritalStatus
        toReturn.HowRelated = sHowRelated
        toReturn.CeremonyCity = sCeremonyCity
        toReturn.CeremonyCounty = sCeremonyCounty
        toReturn.CeremonyState = iCeremonyState

        toReturn.ReturnedDate = dtReturnedDate
        toReturn.ReturnedBy = iReturnedBy
        toReturn.ReturnedByTitle = sReturnedByTitle
        toReturn.ResidenceStreet = sResidenceStreet
        toReturn.ResidenceCity = sResidenceCity
        toReturn.ResidenceState = iResidenceState
        toReturn.ResidenceZip = sResidenceZip
        toReturn.HadCounciling = iHadCounceling
        toReturn.IssueDate = dtIssueDate
        toReturn.MarriageLocation = sMarriageLocation
        toReturn.RecordedDate = dtRecordedDate
        toReturn.RecordedBy = iRecordedBy
        toReturn.RecordeByTitle = sRecordedByTitle
        toReturn.MailToStreet = sMailToStreet
        toReturn.MailToCity = sMailToCity
        toReturn.MailToState = iMailToState
        toReturn.MailToZip = sMailToZip
        toReturn.CeremonyPerformedBy = sCeremonyPerformedBy
        toReturn.FiveDayWaiver = iFiveDayWaiver
        toReturn.MarriageType = sMarrigeType

        Return toReturn
    End Function
End Class
