''' <summary>
''' The document-side validators that need no database: documents, instruments, legals, parties
''' and their addresses, related documents, images, historical indexes and subdivisions.
''' </summary>
Public Class DocumentsTests

    <Fact>
    Public Sub Document_ValidateBuildsTheDocumentFromItsSetters()
        Dim logs As New List(Of ConversionLog)
        Dim v As New DocumentsValidator
        v.setDocNumber("2001-0042")
        v.setDepartmentID(3)
        ' With no date value passed, the text "03/15/1999" is parsed, which gives DocDate
        ' 3/15/1999.
        v.setDocumentDate(Nothing, "03/15/1999", "2001-0042", logs)
        ' A date value with empty text is taken as it is for RecDateTime.
        v.setRecordDateTime(#3/16/1999 10:30:00 AM#, "", "2001-0042", logs)
        v.setReturnTo("Jane Doe")
        v.setReturnZip("12345-6789")
        ' Pages, like the other logged setters, takes both the number and its source text together
        ' with the document number and the log list.
        v.setPages(3, "3", "2001-0042", logs)
        v.setConsideration(1500D, "1500", "2001-0042", logs)
        v.setCreatorID("12", "12", "2001-0042", logs)
        ' Given 1/1/1900, this reads back as Nothing, as checked below.
        v.setDateReturned(#1/1/1900#)
        Dim doc As Document = v.Validate(logs)
        Assert.Equal("2001-0042", doc.DocNum)
        Assert.Equal(3, doc.DeptID)
        Assert.Equal(#3/15/1999#, doc.DocDate.Value)
        Assert.Equal(#3/16/1999 10:30:00 AM#, doc.RecDateTime)
        Assert.Equal("Jane Doe", doc.ReturnTo)
        Assert.Equal(3, doc.Pages)
        Assert.Equal(1500D, doc.Consideration)
        Assert.Null(doc.DateReturned)
        ' Every input was valid, so neither the setters nor Validate added a log entry.
        Assert.Empty(logs)
    End Sub

    <Fact>
    Public Sub Document_InvalidDateIsLoggedAndMissingRecordDateBecomes1900()
        Dim logs As New List(Of ConversionLog)
        Dim v As New DocumentsValidator
        v.setDocNumber("D-7")
        ' Month 13 does not parse, so this adds the single Invalid Entry log checked below and
        ' leaves DocDate Nothing.
        v.setDocumentDate(Nothing, "13/45/1999", "D-7", logs)
        ' With no value and empty text, no log is added, yet Validate later fills RecDateTime with
        ' 1/1/1900.
        v.setRecordDateTime(Nothing, "", "D-7", logs)
        Dim entry As ConversionLog = Assert.Single(logs)
        Assert.Equal("D-7", entry.DocNumber)
        Assert.Equal("13/45/1999", entry.OriginalValue)
        Assert.Equal("Invalid date for document date", entry.Comment)
        Assert.Equal("Documents", entry.ConversionSection)
        Assert.Equal("Invalid Entry", entry.Type)
        Dim doc As Document = v.Validate(logs)
        Assert.Null(doc.DocDate)
        Assert.Equal(#1/1/1900#, doc.RecDateTime)
    End Sub

    <Fact>
    Public Sub Document_ValidateGivesNothingWithoutADocNumberAndSettersRejectLongValues()
        Dim v As New DocumentsValidator
        ' Without a document number, Validate gives Nothing instead of throwing. A 21-character
        ' number, a 3-letter state and an empty zip are each refused with
        ' ArgumentOutOfRangeException.
        Assert.Null(v.Validate(New List(Of ConversionLog)))
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() v.setDocNumber(New String("1"c, 21)))
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() v.setReturnState("TEX"))
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() v.setReturnZip(""))
    End Sub

    <Fact>
    Public Sub Instrument_LongNameAndCodeAreCutAndLogged()
        Dim logs As New List(Of ConversionLog)
        Dim v As New InstrumentsValidator
        Dim name As String = New String("W"c, 55)
        ' The 55 characters are cut to 50, and the log keeps the full name as OriginalValue.
        v.setInstrumentName(name, logs)
        ' The 20-character code is cut to 15, and its log comment names the instrument it belongs
        ' to.
        v.setCode("WARRANTYDEEDCODE1234", name, logs)
        Dim inst As Instrument = v.Validate()
        Assert.Equal(New String("W"c, 50), inst.Name)
        Assert.Equal("WARRANTYDEEDCOD", inst.Code)
        Assert.Equal(2, logs.Count)
        Assert.Equal(name, logs(0).OriginalValue)
        Assert.Equal("Truncating instrument code for " & name, logs(1).Comment)
        Assert.All(logs, Sub(entry)
                             Assert.Equal("Instruments", entry.ConversionSection)
                             Assert.Equal("Truncation", entry.Type)
                         End Sub)
    End Sub

    <Fact>
    Public Sub Legal_IrregularBlockAndLotAreAddedToNotes()
        Dim v As New LegalsValidator
        v.setDocID(9)
        ' "5" comes back as "05".
        v.setSec("5")
        ' A block holding a comma and a lot holding a dash stay in their own fields and are also
        ' appended to Notes, each on its own line after the existing text.
        v.setBlock("1,2")
        v.setLot("3-5")
        v.setNotes("Corner lot")
        v.setTwp("T12N")
        v.setLegal("LOT 3-5 BLK 1,2 OAK HILLS")
        Dim legal As Legal = v.Validate()
        Assert.Equal(9, legal.DocID)
        Assert.Equal("05", legal.Sec)
        Assert.Equal("1,2", legal.Block)
        Assert.Equal("Corner lot" & Environment.NewLine & "Block 1,2" & Environment.NewLine & "Lot 3-5", legal.Notes)
        Assert.Equal("T12N", legal.Twp)
        Assert.Equal("LOT 3-5 BLK 1,2 OAK HILLS", legal.Legal)
    End Sub

    <Fact>
    Public Sub Legal_ValidateNeedsADocIDAndSettersRejectLongValues()
        Dim v As New LegalsValidator
        v.setLot("7")
        ' With no DocID, Validate throws instead of giving Nothing as the document and
        ' related-document validators do.
        Assert.Throws(Of ArgumentException)(Sub() v.Validate())
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() v.setDocID(0))
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() v.setSec("123"))
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() v.setBlock("1234"))
        v.setDocID(1)
        ' A plain lot such as "7" adds nothing to Notes, which is then an empty string, not
        ' Nothing.
        Assert.Equal("", v.Validate().Notes)
    End Sub

    <Fact>
    Public Sub Party_LongNameIsCutAndTypeBecomesOneBased()
        Dim v As New PartiesValidator
        v.setDocNumber(12)
        ' No log list is passed, so the 85 characters are cut to 70 with nothing logged.
        v.setPartyName(New String("A"c, 85))
        v.setPartyType(PartiesValidator.Type.Grantee)
        v.setSortOrder(2)
        Dim party As Party = v.Validate()
        Assert.Equal(12, party.DocumentID)
        Assert.Equal(New String("A"c, 70), party.PartyName)
        Assert.Equal(2, party.PartyType)
        Assert.Equal(2, party.SortOrder)
        ' A sort order of 0 is refused with ArgumentException, not ArgumentOutOfRangeException.
        Assert.Throws(Of ArgumentException)(Sub() v.setSortOrder(0))
        Dim unset As New PartiesValidator
        unset.setPartyName("SMITH JOHN")
        ' With no type set, the party is stored as type 1.
        Assert.Equal(1, unset.Validate().PartyType)
    End Sub

    <Fact>
    Public Sub PartyAddress_ValidateBuildsTheAddressOfItsParty()
        Dim v As New PartyAddressValidator
        v.setPartyID(44)
        v.setAddress1("12 Main St")
        ' Nothing is accepted for Address2 and kept as Nothing.
        v.setAddress2(Nothing)
        v.setCity("Springfield")
        v.setState("IL")
        v.setZip("62701-1234")
        Dim address As PartyAddress = v.Validate(1, "D-1")
        Assert.Equal(44, address.PartyID)
        Assert.Equal("12 Main St", address.Address1)
        Assert.Null(address.Address2)
        Assert.Equal("IL", address.State)
        Assert.Equal("62701-1234", address.Zip)
    End Sub

    <Fact>
    Public Sub PartyAddress_NeedsAPartyAndRejectsBadValues()
        Dim v As New PartyAddressValidator
        ' Validate before setPartyID ends in NullReferenceException, and setPartyID(0) throws
        ' ArgumentNullException, unlike the range checks that follow.
        Assert.Throws(Of NullReferenceException)(Sub() v.Validate(1, "D-1"))
        Assert.Throws(Of ArgumentNullException)(Sub() v.setPartyID(0))
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() v.setState(""))
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() v.setZip("12345-67890"))
    End Sub

    <Fact>
    Public Sub RelatedDocument_ValidateNeedsADocID()
        Dim v As New RelatedDocsValidator
        v.setRelatedDocNumber("1998-0100")
        v.setRelatedDocId(77)
        v.setRelatedBook("B12")
        v.setRelatedPage("340")
        ' The other fields are set, but with no DocID Validate still gives Nothing.
        Assert.Null(v.Validate())
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() v.setDocID(0))
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() v.setRelatedPage(New String("9"c, 11)))
        v.setDocID(5)
        Dim related As RelatedDocument = v.Validate()
        Assert.Equal(5, related.DocID)
        Assert.Equal(77, related.RelatedDocID)
        Assert.Equal("1998-0100", related.RelatedDocNumber)
        Assert.Equal("B12", related.RelatedBook)
        Assert.Equal("340", related.RelatedPage)
    End Sub

    <Fact>
    Public Sub Image_ValidateNeedsDocPageFileAndPath()
        Dim v As New ImagesValidator
        v.setDocID(5)
        v.setPageNumber(2)
        v.setFileName("00000005_0002.tif")
        ' The document, page and file name are set but the relative path is not, so Validate gives
        ' Nothing.
        Assert.Null(v.Validate())
        v.setRelativePath("1999\03")
        Dim img As Image = v.Validate()
        Assert.Equal(5, img.DocID)
        Assert.Equal(2, img.PageNumber)
        Assert.Equal("00000005_0002.tif", img.FileName)
        Assert.Equal("1999\03", img.RelativePath)
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() v.setPageNumber(0))
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() v.setDocID(-1))
    End Sub

    <Fact>
    Public Sub HistoricalIndex_ListingAndImageCarryTheirValues()
        Dim listing As New HistoricalIndexListingValidator
        listing.setName("Grantor Index 1890-1899")
        listing.setParentID(2)
        listing.setRestricted(True)
        Dim l As HistoricalIndexListing = listing.Validate()
        Assert.Equal("Grantor Index 1890-1899", l.Name)
        Assert.Equal(2, l.ParentID)
        Assert.True(l.Restricted)
        ' A 101-character name is refused rather than cut.
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() listing.setName(New String("N"c, 101)))

        Dim image As New HistoricalIndexImageValidator
        image.setIndexListingID(4)
        image.setRelativePath("index\1890")
        image.setFileName("page0001.tif")
        ' Page 0 is accepted here, while ImagesValidator refuses it.
        image.setPageNumber(0)
        Dim i As HistoricalIndexImage = image.Validate()
        Assert.Equal(4, i.HistoricalIndexListingID)
        Assert.Equal("index\1890", i.RelativePath)
        Assert.Equal("page0001.tif", i.FileName)
        Assert.Equal(0, i.PageNumber)
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() image.setIndexListingID(-1))
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() image.setFileName(New String("f"c, 31)))
    End Sub

    <Fact>
    Public Sub Subdivision_LongTextIsCutAndLoggedUnderLookups()
        Dim logs As New List(Of ConversionLog)
        Dim v As New SubdivisionsValidator
        Dim name As String = New String("S"c, 85)
        v.setSubdivisionName(name, logs)
        v.setSubCode("ABCDEFGHIJKL", name, logs)
        ' The 85, 12 and 60 characters become 70, 10 and 50, with one Truncation log each, in call
        ' order.
        v.setDescription(New String("d"c, 60), name, logs)
        Dim subdivision As Subdivision = v.Validate()
        Assert.Equal(New String("S"c, 70), subdivision.Name)
        Assert.Equal("ABCDEFGHIJ", subdivision.Code)
        Assert.Equal(New String("d"c, 50), subdivision.Description)
        Assert.Equal(3, logs.Count)
        Assert.Equal("Truncating Subdivision code for " & name, logs(1).Comment)
        Assert.All(logs, Sub(entry)
                             Assert.Equal("Lookups", entry.ConversionSection)
                             Assert.Equal("Truncation", entry.Type)
                         End Sub)
        Dim fits As New SubdivisionsValidator
        ' A name that fits within 70 characters adds no log, so the count stays at 3.
        fits.setSubdivisionName("OAK HILLS", logs)
        Assert.Equal("OAK HILLS", fits.Validate().Name)
        Assert.Equal(3, logs.Count)
    End Sub

End Class
