''' <summary>
''' The jobs that resolve names to ids on the caller's connection, run against the SQL Server
''' stand-in in stubs/. Each test replaces the lookup rows with the ones it needs.
''' </summary>
Public Class LookupsTests
    Implements IClassFixture(Of StandInFixture)

    ''' <summary>
    ''' Every test in this class gets the same instance, since xUnit builds one fixture per class
    ''' and passes it to each test's constructor.
    ''' </summary>
    Private ReadOnly standIn As StandInFixture

    ''' <summary>
    ''' xUnit supplies the fixture here, so no test starts a server of its own.
    ''' </summary>
    Public Sub New(ByVal fixture As StandInFixture)
        standIn = fixture
    End Sub

    <Fact>
    Public Sub DocumentInstrument_LinksTheLookedUpInstrumentWithBookAndPage()
        Using con As SqlConnection = standIn.Open()
            ' The UNKNOWN row at id 1 is the fallback used in the next test; here the name matches
            ' the row at id 7 instead.
            Insert(con, "Instruments", 1, "UNKNOWN")
            Insert(con, "Instruments", 7, "WARRANTY DEED")
            ' The setters that take this list append one ConversionLog for each value they cut,
            ' and the test counts the entries afterwards.
            Dim logs As New List(Of ConversionLog)
            Dim v As New DocumentsValidator
            v.setDocNumber("2001-0042")
            v.setInstrumentName(con, "WARRANTY DEED", "2001-0042", logs)
            ' This is 31 characters of "B", and Book is expected to come back as the first 30.
            v.setBook(New String("B"c, 31), "2001-0042", logs)
            ' Twelve digits are expected to be cut to the first ten, "1234567890", which gives the
            ' second log entry, "Truncating Page".
            v.setPage("123456789012", "2001-0042", logs)
            v.setVolume("V12", "2001-0042", logs)
            ' Expected result: two log entries, both tagged with the doc number passed to the
            ' setters and typed "Truncation".
            Dim link As DocumentInstrument = v.ValidateDocInstrument(42)
            Assert.Equal(42, link.DocumentId)
            Assert.Equal(7, link.InstrumentId)
            Assert.Equal(New String("B"c, 30), link.Book)
            Assert.Equal("1234567890", link.Page)
            Assert.Equal("V12", link.VolCert)
            Assert.Equal(2, logs.Count)
            Assert.Equal("Truncating Page", logs(1).Comment)
            Assert.All(logs, Sub(entry)
                                 Assert.Equal("2001-0042", entry.DocNumber)
                                 Assert.Equal("Truncation", entry.Type)
                             End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub DocumentInstrument_UnknownNameFallsBackToTheUnknownInstrumentOrZero()
        Using con As SqlConnection = standIn.Open()
            Insert(con, "Instruments", 1, "UNKNOWN")
            Dim v As New DocumentsValidator
            v.setInstrumentName(con, "QUITCLAIM", "D-1", New List(Of ConversionLog))
            ' QUITCLAIM has no row, so the expected id is 1, the id of the UNKNOWN row.
            Assert.Equal(1, v.ValidateDocInstrument(1).InstrumentId)
        End Using
        ' Each Open deletes all lookup rows, so this block runs with no UNKNOWN row and the
        ' expected id drops to 0.
        Using con As SqlConnection = standIn.Open()
            Dim v As New DocumentsValidator
            v.setInstrumentName(con, "QUITCLAIM", "D-1", New List(Of ConversionLog))
            Assert.Equal(0, v.ValidateDocInstrument(1).InstrumentId)
        End Using
    End Sub

    <Fact>
    Public Sub MarriageLicense_ClerksAndStatesAreLookedUp()
        Using con As SqlConnection = standIn.Open()
            Insert(con, "Users", 5, "JDOE")
            Insert(con, "Users", 6, "RSMITH")
            Insert(con, "Users", 8, "KLEE")
            ' States rows also carry an abbreviation, but the license setters look a state up by
            ' its full name, "Texas".
            Insert(con, "States", 48, "Texas", "TX")
            Dim v As New MarriageLicensesValidator
            v.setLicenseNumber("ML-1999-17")
            ' Each clerk setter takes the connection and resolves the name to its Users id during
            ' the call, so the rows above must exist before these calls.
            v.setIssuedBy("JDOE", con)
            v.setReturnedBy("RSMITH", con)
            v.setRecordedBy("KLEE", con)
            v.setRecordedDocID(901)
            v.setCeremonyType("CIVIL")
            v.setMaritalStatus("DIVORCED")
            ' "Y" is expected to give a true flag, as are setFiveDayWaiver("Y") and
            ' setHadCounceling("yes") below, all checked through CBool.
            v.setAreApplicantsRelated("Y")
            v.setHowRelated("COUSINS")
            v.setCeremonyCity("AUSTIN")
            v.setCeremonyCounty("TRAVIS")
            v.setCeremonyState("Texas", con)
            v.setResidenceState("Texas", con)
            v.setMailToState("Texas", con)
            v.setMailToStreet("PO BOX 12")
            v.setMailToCity("ROUND ROCK")
            v.setMailToZip("78680")
            v.setCeremonyPerformedBy("REV. A. GREEN")
            v.setFiveDayWaiver("Y")
            v.setMarriageType("CEREMONIAL")
            v.setMarrigeDate(#6/12/1999#)
            v.setHadCounceling("yes")
            Dim license As MarriageLicense = v.Validate()
            Assert.Equal("ML-1999-17", license.LicenseNumber)
            Assert.Equal(5, license.IssuedBy)
            Assert.Equal(6, license.ReturnedBy)
            Assert.Equal(8, license.RecordedBy)
            Assert.Equal(901, license.RecordedDocID)
            Assert.Equal("CIVIL", license.CeremonyType)
            Assert.Equal("DIVORCED", license.MaritalStatus)
            Assert.True(CBool(license.AreApplicantsRelated))
            Assert.Equal("COUSINS", license.HowRelated)
            Assert.Equal("AUSTIN", license.CeremonyCity)
            Assert.Equal("TRAVIS", license.CeremonyCounty)
            Assert.Equal(48, license.CeremonyState)
            Assert.Equal(48, license.ResidenceState)
            Assert.Equal(48, license.MailToState)
            Assert.Equal("PO BOX 12", license.MailToStreet)
            Assert.Equal("ROUND ROCK", license.MailToCity)
            Assert.Equal("78680", license.MailToZip)
            Assert.Equal("REV. A. GREEN", license.CeremonyPerformedBy)
            Assert.True(CBool(license.FiveDayWaiver))
            Assert.Equal("CEREMONIAL", license.MarriageType)
            Assert.Equal(#6/12/1999#, license.MarriageDate.Value)
            Assert.True(CBool(license.HadCounciling))
        End Using
    End Sub

    <Fact>
    Public Sub MarriageLicense_BlankNamesMakeNoLookupAndUnknownNamesGiveZero()
        ' The setters below get Nothing for the connection, and the test expects blank or Nothing
        ' names to skip the lookup rather than fail on it, leaving those ids at 0.
        Dim v As New MarriageLicensesValidator
        v.setIssuedBy("", Nothing)
        v.setReturnedBy(Nothing, Nothing)
        v.setCeremonyState("", Nothing)
        ' "N" is expected to give 0 here, while "yes" gave a true value in the previous test.
        v.setHadCounceling("N")
        Using con As SqlConnection = standIn.Open()
            Insert(con, "Users", 5, "JDOE")
            ' This is the only lookup with a connection: NOBODY has no Users row, so RecordedBy is
            ' expected to be 0 rather than an error.
            v.setRecordedBy("NOBODY", con)
        End Using
        ' Validate runs after the connection is disposed, so it is expected to use only the ids
        ' the setters already stored.
        Dim license As MarriageLicense = v.Validate()
        Assert.Equal(0, license.IssuedBy)
        Assert.Equal(0, license.ReturnedBy)
        Assert.Equal(0, license.CeremonyState)
        Assert.Equal(0, license.RecordedBy)
        Assert.Equal(0, license.HadCounciling)
        ' A 21-character license number is expected to be refused with ArgumentOutOfRangeException
        ' rather than cut.
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() v.setLicenseNumber(New String("L"c, 21)))
    End Sub

    <Fact>
    Public Sub MarriageParty_PlaceOfBirthIsLookedUpByAbbreviation()
        Using con As SqlConnection = standIn.Open()
            Insert(con, "States", 48, "Texas", "TX")
            Insert(con, "States", 22, "Louisiana", "LA")
            Dim v As New MarriagePartiesValidator
            ' Validate on a new validator is expected to throw NullReferenceException before the
            ' required values are set.
            Assert.Throws(Of NullReferenceException)(Sub() v.Validate())
            v.setLicenseID(3)
            v.setType(1)
            v.setFirstName("MARY")
            v.setLastName("JONES")
            ' The overload with a connection looks the place of birth up by abbreviation, so TX
            ' gives 48; the one-argument overload that follows sets POBText and leaves POB at 48.
            v.setPOB("TX", con)
            v.setPOB("AUSTIN TX")
            v.setState("TX")
            v.setDOB(#4/2/1975#)
            Dim party As MarriageParty = v.Validate()
            Assert.Equal(3, party.LicenseID)
            Assert.Equal("MARY", party.FirstName)
            Assert.Equal(48, party.POB)
            Assert.Equal("AUSTIN TX", party.POBText)
            Assert.Equal("TX", party.State)
            Assert.Equal(#4/2/1975#, party.DOB)
            ' A license id of 0 is expected to be rejected with ArgumentNullException.
            Assert.Throws(Of ArgumentNullException)(Sub() v.setLicenseID(0))
        End Using
    End Sub

    <Fact>
    Public Sub MarriagePartyParent_PlaceOfBirthIsLookedUpByStateName()
        Using con As SqlConnection = standIn.Open()
            Insert(con, "States", 48, "Texas", "TX")
            Insert(con, "States", 22, "Louisiana", "LA")
            Dim v As New MarriagePartyParentsValidator
            Assert.Throws(Of NullReferenceException)(Sub() v.Validate())
            v.setPartyID(11)
            v.setType(2)
            v.setFullName("ROBERT JONES")
            ' Here the lookup goes by full state name, and the same call is expected to store that
            ' name as POBText, so no text overload is called.
            v.setPOB("Louisiana", con)
            v.setState("LA")
            Dim parent As MarriagePartyParent = v.Validate()
            Assert.Equal(11, parent.PartyID)
            Assert.Equal("ROBERT JONES", parent.FullName)
            Assert.Equal(22, parent.POB)
            Assert.Equal("Louisiana", parent.POBText)
            Assert.Equal("LA", parent.State)
            ' A 51-character first name is expected to throw ArgumentOutOfRangeException.
            Assert.Throws(Of ArgumentOutOfRangeException)(Sub() v.setFirstName(New String("F"c, 51)))
        End Using
    End Sub

    ''' <summary>
    ''' Inserts one lookup row; the abbreviation is for States only.
    ''' </summary>
    Private Shared Sub Insert(ByVal con As SqlConnection, ByVal table As String, ByVal id As Integer, ByVal name As String, Optional ByVal abbreviation As String = Nothing)
        ' The table name is formatted into the SQL text because SQL parameters carry only values,
        ' not identifiers; id, name and abbreviation go in as parameters.
        Dim sql As String = If(abbreviation Is Nothing, "INSERT INTO {0} (ID, Name) VALUES (@id, @name)", "INSERT INTO {0} (ID, Name, Abbreviation) VALUES (@id, @name, @abbreviation)")
        Using cmd As New SqlCommand(String.Format(sql, table), con)
            cmd.Parameters.AddWithValue("@id", id)
            cmd.Parameters.AddWithValue("@name", name)
            ' Without an abbreviation the parameter is left out, which matches the two-column
            ' INSERT chosen above.
            If abbreviation IsNot Nothing Then
                cmd.Parameters.AddWithValue("@abbreviation", abbreviation)
            End If
            cmd.ExecuteNonQuery()
        End Using
    End Sub

End Class

''' <summary>
''' The SQL Server stand-in, started on a free port of 127.0.0.1 for the tests of one class.
''' </summary>
Public Class StandInFixture
    Implements IDisposable

    ''' <summary>
    ''' Port 0 is passed here, and the port actually used is read from server.Port when a connection
    ''' is built.
    ''' </summary>
    Private ReadOnly server As New TdsServer(0)

    ''' <summary>
    ''' Opens a connection to the stand-in and empties the lookup tables.
    ''' </summary>
    Public Function Open() As SqlConnection
        ' Each call opens a new connection that the caller owns and disposes through its Using
        ' block.
        Dim con As New SqlConnection("Data Source=127.0.0.1," & server.Port & ";User ID=conversion;Password=conversion")
        con.Open()
        ' The three lookup tables are emptied on every Open, so each test, and each Using block
        ' within a test, starts with no lookup rows.
        Using cmd As New SqlCommand("DELETE FROM Instruments; DELETE FROM Users; DELETE FROM States", con)
            cmd.ExecuteNonQuery()
        End Using
        Return con
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Connections that are disposed go back to the ADO.NET pool still open to the server, so
        ' clearing the pools first closes them before the server is disposed.
        SqlConnection.ClearAllPools()
        server.Dispose()
    End Sub
End Class
