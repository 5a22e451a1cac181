Imports System.Data.SqlClient
Imports ConversionStorage.Domain
''' <summary>
''' Collects one party of a marriage license through setters, and Validate copies the fields into a
''' MarriageParty. Text setters store Nothing without a check and throw on non-null text that is too
''' long. Integer setters reject 0 as missing.
''' </summary>
Public Class MarriagePartiesValidator
    Private LicenseID As Integer = 0
    Private Type As Integer = 0
    Private FirstName As String = ""
    Private MiddleName As String = ""
    Private LastName As String = ""
    Private MaidenName As String = ""
    Private SSN As String = ""
    Private Street As String = ""
    Private City As String = ""
    Private State As String = ""
    Private Zip As String = ""
    Private POB As Integer = 0
    Private POBText As String = String.Empty
    Private DOB As Date = Nothing
    Private DateEnded As Date = Nothing
    Private Education As Integer = 0
    Private ProofTypeID As Integer = 0
    Private College As Integer = 0
    Private Birthplace As String = ""
    Private CourtType As String = ""
    Private EndReasonID As Integer = 0
    Private PrevMarriageLocation As String = ""
    Private ProofDescription As String = ""
    Private BirthName As String = ""
    Private ResidenceCounty As String = ""
    Private RaceID As Integer = 0
    Private MarriageCount As Integer = 0
    Private AltFirstName As String = ""
    Private AltMiddleName As String = ""
    Private AltLastName As String = ""
    Private HasFelonyConviction As Boolean = False
    Private FelonyLocation As String = ""
    Private ApproximateEndDate As String = ""
    Private Suffix As String = ""

#Region "SETTERS"

    ''' <summary>
    ''' Zero is rejected as missing. Once this setter has run, the party belongs to a nonzero
    ''' license.
    ''' </summary>
    Public Sub setLicenseID(ByVal iLicenseID As Integer)
        If iLicenseID = 0 Then
            Throw New ArgumentNullException
        Else
            LicenseID = iLicenseID
        End If
    End Sub

    Public Sub setType(ByVal iType As Integer)
        If iType = 0 Then
            Throw New ArgumentNullException
        Else
            Type = iType
        End If
    End Sub

    ''' <summary>
    ''' Name limits differ. First, last, maiden and alternate first names allow 250 characters,
    ''' while middle, alternate middle and alternate last names allow 150.
    ''' </summary>
    Public Sub setFirstName(ByVal sFirstName As String)
        If sFirstName Is Nothing Then
            FirstName = sFirstName
        Else
            If sFirstName.Length > 250 Then
                Throw New ArgumentOutOfRangeException("FirstName", "The FirstName has to be 250 characters or less")
            Else
                FirstName = sFirstName
            End If
        End If
    End Sub

    Public Sub setMiddleName(ByVal sMiddleName As String)
        If sMiddleName Is Nothing Then
            MiddleName = sMiddleName
        Else
            If sMiddleName.Length > 150 Then
                Throw New ArgumentOutOfRangeException("MiddleName", "The MiddleName has to be 150 characters or less")
            Else
                MiddleName = sMiddleName
            End If
        End If
    End Sub

    Public Sub setLastName(ByVal sLastName As String)
        If sLastName Is Nothing Then
            LastName = sLastName
        Else
            If sLastName.Length > 250 Then
                Throw New ArgumentOutOfRangeException("LastName", "The LastName has to be 250 characters or less")
            Else
                LastName = sLastName
            End If
        End If
    End Sub

    Public Sub setMaidenName(ByVal sMaidenName As String)
        If sMaidenName Is Nothing Then
            MaidenName = sMaidenName
        Else
            If sMaidenName.Length > 250 Then
                Throw New ArgumentOutOfRangeException("MaidenName", "The MaidenName has to be 250 characters or less")
            Else
                MaidenName = sMaidenName
            End If
        End If
    End Sub
    ''' <summary>
    ''' The SSN is kept as text of up to 50 characters. Only the length is checked, not the format.
    ''' </summary>
    Public Sub setSSN(ByVal sSSN As String)
        If sSSN Is Nothing Then
            SSN = sSSN
        Else
            If sSSN.Length > 50 Then
                Throw New ArgumentOutOfRangeException("SSN", "The SSN has to be 50 characters or less")
            Else
                SSN = sSSN
            End If
        End If
    End Sub

    Public Sub setStreet(ByVal sStreet As String)
        If sStreet Is Nothing Then
            Street = sStreet
        Else
            If sStreet.Length > 150 Then
                Throw New ArgumentOutOfRangeException("Street", "The Street has to be 150 characters or less")
            Else
                Street = sStreet
            End If
        End If
    End Sub

    Public Sub setCity(ByVal sCity As String)
        If sCity Is Nothing Then
            City = sCity
        Else
            If sCity.Length > 150 Then
                Throw New ArgumentOutOfRangeException("City", "The City has to be 150 characters or less")
            Else
                City = sCity
            End If
        End If
    End Sub

    Public Sub setState(ByVal sState As String)
        If sState Is Nothing Then
            State = sState
        Else
            If sState.Length > 10 Then
                Throw New ArgumentOutOfRangeException("State", "The State has to be 10 characters or less")
            Else
                State = sState
            End If
        End If
    End Sub

    Public Sub setZip(ByVal sZip As String)
        If sZip Is Nothing Then
            Zip = sZip
        Else
            If sZip.Length > 50 Then
                Throw New ArgumentOutOfRangeException("Zip", "The Zip has to be 50 characters or less")
            Else
                Zip = sZip
            End If
        End If
    End Sub

    'setters of both number and text
    Public Sub setPOB(ByVal sPOB As String)
        ' This overload stores only the text. The overload that takes a connection sets only the
        ' numeric POB, so a caller who wants both must call both.
        POBText = sPOB
    End Sub
    ''' <summary>
    ''' Only the numeric POB is set here. POBText keeps whatever the one-argument overload stored.
    ''' </summary>
    Public Sub setPOB(ByVal sPOB As String, ByVal con As SqlConnection)
        POB = GetStateAbbrev(con, sPOB)
    End Sub

    ''' <summary>
    ''' Comparing a Date with Nothing tests for Date.MinValue (1 January of year 1). Only that
    ''' default date is rejected, and any real date is stored.
    ''' </summary>
    Public Sub setDOB(ByVal dDOB As Date)
        If dDOB = Nothing Then
            Throw New ArgumentNullException
        Else
            DOB = dDOB
        End If
    End Sub

    ''' <summary>
    ''' Zero counts as missing, but a negative count is accepted.
    ''' </summary>
    Public Sub setMarriageCount(ByVal iMarriageCount As Integer)
        If iMarriageCount = 0 Then
            Throw New ArgumentNullException
        Else
            MarriageCount = iMarriageCount
        End If
    End Sub

    ''' <summary>
    ''' Follows the same rule as setDOB: only Date.MinValue is rejected.
    ''' </summary>
    Public Sub setDateEnded(ByVal dDateEnded As Date)
        If dDateEnded = Nothing Then
            Throw New ArgumentNullException
        Else
            DateEnded = dDateEnded
        End If
    End Sub

    ''' <summary>
    ''' Education, College, EndReasonID, RaceID and ProofTypeID all reject 0 as missing. When their
    ''' setter is never called, they reach storage as 0.
    ''' </summary>
    Public Sub setEducation(ByVal iEducation As Integer)
        If iEducation = 0 Then
            Throw New ArgumentNullException
        Else
            Education = iEducation
        End If
    End Sub

    Public Sub setCollege(ByVal iCollege As Integer)
        If iCollege = 0 Then
            Throw New ArgumentNullException
        Else
            College = iCollege
        End If
    End Sub

    Public Sub setEndReasonID(ByVal iEndReasonID As Integer)
        If iEndReasonID = 0 Then
            Throw New ArgumentNullException
        Else
            EndReasonID = iEndReasonID
        End If
    End Sub

    Public Sub setRaceID(ByVal iRaceID As Integer)
        If iRaceID = 0 Then
            Throw New ArgumentNullException
        Else
            RaceID = iRaceID
        End If
    End Sub

    Public Sub setProofTypeID(ByVal iProofTypeID As Integer)
        If iProofTypeID = 0 Then
            Throw New ArgumentNullException
        Else
            ProofTypeID = iProofTypeID
        End If
    End Sub

    Public Sub setBirthplace(ByVal sBirthplace As String)
        If sBirthplace Is Nothing Then
            Birthplace = sBirthplace
        Else
            If sBirthplace.Length > 150 Then
                Throw New ArgumentOutOfRangeException("Birthplace", "The Birthplace has to be 150 characters or less")
            Else
                Birthplace = sBirthplace
            End If
        End If
    End Sub

    Public Sub setCourtType(ByVal sCourtType As String)
        If sCourtType Is Nothing Then
            CourtType = sCourtType
        Else
            If sCourtType.Length > 50 Then
                Throw New ArgumentOutOfRangeException("CourtType", "The CourtType has to be 50 characters or less")
            Else
                CourtType = sCourtType
            End If
        End If
    End Sub

    Public Sub setPrevMarriageLocation(ByVal sPrevMarriageLocation As String)
        If sPrevMarriageLocation Is Nothing Then
            PrevMarriageLocation = sPrevMarriageLocation
        Else
            If sPrevMarriageLocation.Length > 150 Then
                Throw New ArgumentOutOfRangeException("PrevMarriageLocation", "The PrevMarriageLocation has to be 150 characters or less")
            Else
                PrevMarriageLocation = sPrevMarriageLocation
            End If
        End If
    End Sub

    Public Sub setResidenceCounty(ByVal sCounty As String)
        If sCounty Is Nothing Then
            ResidenceCounty = sCounty
        Else
            If sCounty.Length > 100 Then
                Throw New ArgumentOutOfRangeException("ResidenceCounty", "The ResidenceCounty has to be 100 characters or less")
            Else
                ResidenceCounty = sCounty
            End If
        End If
    End Sub

    Public Sub setProofDescription(ByVal sProofDescription As String)
        If sProofDescription Is Nothing Then
            ProofDescription = sProofDescription
        Else
            If sProofDescription.Length > 250 Then
                Throw New ArgumentOutOfRangeException("ProofDescription", "The ProofDescription has to be 250 characters or less")
            Else
                ProofDescription = sProofDescription
            End If
        End If
    End Sub

    Public Sub setBirthName(ByVal sBirthName As String)
        If sBirthName Is Nothing Then
            BirthName = sBirthName
        Else
            If sBirthName.Length > 50 Then
                Throw New ArgumentOutOfRangeException("BirthName", "The BirthName has to be 50 characters or less")
            Else
                BirthName = sBirthName
            End If
        End If
    End Sub

    Public Sub setAltFirstName(ByVal sAltFirstName As String)
        If sAltFirstName Is Nothing Then
            AltFirstName = sAltFirstName
        Else
            If sAltFirstName.Length > 250 Then
                Throw New ArgumentOutOfRangeException("AltFirstName", "The AltFirstName has to be 250 characters or less")
            Else
                AltFirstName = sAltFirstName
            End If
        End If
    End Sub

    Public Sub setAltMiddleName(ByVal sAltMiddleName As String)
        If sAltMiddleName Is Nothing Then
            AltMiddleName = sAltMiddleName
        Else
            If sAltMiddleName.Length > 150 Then
                Throw New ArgumentOutOfRangeException("AltMiddleName", "The AltMiddleName has to be 150 characters or less")
            Else
                AltMiddleName = sAltMiddleName
            End If
        End If
    End Sub

    Public Sub setAltLastName(ByVal sAltLastName As String)
        If sAltLastName Is Nothing Then
            AltLastName = sAltLastName
        Else
            If sAltLastName.Length > 150 Then
                Throw New ArgumentOutOfRangeException("AltLastName", "The AltLastName has to be 150 characters or less")
            Else
                AltLastName = sAltLastName
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only True is accepted and False throws. For a party without a conviction, callers skip this
    ''' setter and the False default is kept.
    ''' </summary>
    Public Sub setHasFelonyConviction(ByVal bHasFelonyConviction As Boolean)
        If bHasFelonyConviction = False Then
            Throw New ArgumentNullException
        Else
            HasFelonyConviction = bHasFelonyConviction
        End If
    End Sub

    'this is not a bool but a string.
    Public Sub setFelonyLocation(ByVal sFelonyLocation As String)
        If sFelonyLocation Is Nothing Then
            FelonyLocation = sFelonyLocation
        Else
            If sFelonyLocation.Length > 250 Then
                Throw New ArgumentOutOfRangeException("FelonyLocation", "The FelonyLocation has to be 250 characters or less")
            Else
                FelonyLocation = sFelonyLocation
            End If
        End If
    End Sub

    ''' <summary>
    ''' The approximate end date stays free text of up to 50 characters and is never parsed as a
    ''' Date.
    ''' </summary>
    Public Sub setApproximateEndDate(ByVal sApproximateEndDate As String)
        If sApproximateEndDate Is Nothing Then
            ApproximateEndDate = sApproximateEndDate
        Else
            If sApproximateEndDate.Length > 50 Then
                Throw New ArgumentOutOfRangeException("ApproximateEndDate", "The ApproximateEndDate has to be 50 characters or less")
            Else
                ApproximateEndDate = sApproximateEndDate
            End If
        End If
    End Sub

    ''' <summary>
    ''' Suffix has the shortest text limit in this class, 25 characters.
    ''' </summary>
    Public Sub setSuffix(ByVal sSuffix As String)
        If sSuffix Is Nothing Then
            Suffix = sSuffix
        Else
            If sSuffix.Length > 25 Then
                Throw New ArgumentOutOfRangeException("Suffix", "The Suffix has to be 25 characters or less")
            Else
                Suffix = sSuffix
            End If
        End If
    End Sub

#End Region

#Region "GETTERS"

    Public Function Validate() As ConversionStorage.Domain.MarriageParty
        ' Comparing the Integer with Nothing tests for 0, so this throws when setLicenseID never
        ' ran. Type and the other IDs are not checked and may reach storage as 0.
        If (LicenseID = Nothing) Then
            Throw New NullReferenceException("The LicenseID cannot be null")
        End If
        Dim toReturn As New ConversionStorage.Domain.MarriageParty()
        toReturn.LicenseID = LicenseID
        toReturn.Type = Type
        toReturn.FirstName = FirstName
        toReturn.MiddleName = MiddleName
        toReturn.LastName = LastName
        toReturn.MaidenName = MaidenName
        toReturn.SSN = SSN
        toReturn.Street = Street
        toReturn.City = City
        toReturn.State = State
        toReturn.Zip = Zip
        toReturn.POB = POB
        toReturn.POBText = POBText
        ' DOB and DateEnded are plain Dates, so if their setters never ran they reach storage as
        ' Date.MinValue rather than Nothing.
        toReturn.DOB = DOB
        toReturn.MarrigeCount = MarriageCount
        toReturn.DateEnded = DateEnded
        toReturn.Education = Education
        toReturn.College = College
        toReturn.EndReasonID = EndReasonID
        toReturn.RaceID = RaceID
        toReturn.ProofTypeID = ProofTypeID
        toReturn.BirthPlace = Birthplace
        toReturn.CourtType = CourtType
        toReturn.PreviousMarriageLocation = PrevMarriageLocation
        toReturn.ResidenceCounty = ResidenceCounty
        toReturn.ProofDescription = ProofDescription
        toReturn.BirthName = BirthName
        toReturn.AltFirstName = AltFirstName
        toReturn.AltMiddleName = AltMiddleName
        toReturn.AltLastName = AltLastName
        toReturn.HasFelonyConviction = HasFelonyConviction
        toReturn.FelonyLocation = FelonyLocation
        toReturn.ApproximateEndDate = ApproximateEndDate
        toReturn.Suffix = Suffix

        Return toReturn
    End Function
#End Region
End Class
