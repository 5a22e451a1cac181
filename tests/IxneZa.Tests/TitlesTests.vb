''' <summary>
''' Vehicle titles and their liens.
''' </summary>
Public Class TitlesTests

    <Fact>
    Public Sub Title_LongOwnerAndSellerNamesAreCutAndLogged()
        ' setOwnerName and setSellerName append an entry here when they cut a name.
        Dim logs As New List(Of ConversionLog)
        Dim v As New TitlesValidator
        v.setTitleNumber("T0012345")
        v.setMake1("FORD")
        v.setYear("1998")
        v.setVIN("1FTRX18L1WKA12345")
        ' Lower-case "n" is expected to mark the title as new.
        v.setNewUsed("n")
        v.setOdometerRead("45012")
        ' The owner name has 45 characters and the seller name has 41, and both are expected to be
        ' cut to 40, giving one log entry each, owner first.
        v.setOwnerName(New String("O"c, 45), "T0012345", logs)
        v.setSellerName(New String("S"c, 41), "T0012345", logs)
        ' With a cancelled date and no fee set, the title is expected to be both Cancelled and
        ' NoCharge.
        v.setCancelledDate(#6/1/2001#)
        Dim title As Title = v.Validate()
        Assert.Equal("T0012345", title.Number)
        Assert.Equal(1998, title.Year)
        Assert.True(title.IsNew)
        Assert.Equal(45012, title.OdometerRead)
        Assert.True(title.Cancelled)
        Assert.True(title.NoCharge)
        Assert.Equal(New String("O"c, 40), title.OwnerName)
        Assert.Equal(New String("S"c, 40), title.SellerName)
        Assert.Equal(2, logs.Count)
        Assert.Equal("Owner name too long to fit", logs(0).Comment)
        Assert.Equal("Seller name too long to fit", logs(1).Comment)
        Assert.All(logs, Sub(entry)
                             Assert.Equal("T0012345", entry.DocNumber)
                             Assert.Equal("Titles", entry.ConversionSection)
                             Assert.Equal("Truncation", entry.Type)
                         End Sub)
    End Sub

    <Fact>
    Public Sub Title_ValidateNeedsMakeYearAndVin()
        Dim v As New TitlesValidator
        v.setMake1("CHEVROLET")
        v.setYear("98A")
        ' No VIN has been set yet, so Validate is expected to return Nothing rather than a title.
        Assert.Null(v.Validate())
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() v.setTitleNumber(New String("1"c, 21)))
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() v.setOwnerCity(New String("C"c, 21)))
        v.setVIN("1GCEK14K8RZ123456")
        ' Setting a fee is expected to make NoCharge false, unlike in the first test.
        v.setFee(12.5D)
        ' An unrecognised type code "x" is expected to come back as "R", and the year text "98A"
        ' is expected to give 98.
        v.setTypeCode("x")
        Dim title As Title = v.Validate()
        Assert.Equal(98, title.Year)
        Assert.False(title.NoCharge)
        Assert.Equal("R", title.TypeCode)
        Assert.False(title.Cancelled)
    End Sub

    <Fact>
    Public Sub TitleLien_ValidateCarriesTheLienOfItsTitle()
        Dim v As New TitleLiensValidator
        v.setLienNumber("1")
        v.setLienTitleID(31)
        v.setLienHolder("FIRST NATIONAL BANK")
        ' A release date alone, with no released flag, is expected to set Released to 1.
        v.setLienReleaseDate(#2/3/2005#)
        ' The two note calls are expected to be joined with Environment.NewLine rather than one
        ' replacing the other.
        v.setLienNotes("A")
        v.setLienNotes("B")
        ' A document id of 0 is expected to leave DocID as Nothing.
        v.setLienDocId(0)
        v.setLineAmt(2500D)
        Dim lien As TitleLien = v.Validate()
        Assert.Equal("1", lien.Number)
        Assert.Equal(31, lien.TitleID.Value)
        Assert.Equal("FIRST NATIONAL BANK", lien.LienHolder)
        Assert.Equal(1, lien.Released)
        Assert.Equal(#2/3/2005#, lien.ReleaseDateTime.Value)
        Assert.Equal("A" & Environment.NewLine & "B", lien.Notes)
        Assert.Null(lien.DocID)
        Assert.Equal(2500D, lien.Amount)
    End Sub

    <Fact>
    Public Sub TitleLien_NoNumberGivesNothingAndReleaseNeedsTheFlagOrALaterDate()
        Dim v As New TitleLiensValidator
        v.setLienTitleID(31)
        ' 1/1/1900 is expected not to count as a release, so Released stays 0 and ReleaseDateTime
        ' is Nothing.
        v.setLienReleaseDate(#1/1/1900#)
        ' With no lien number set, Validate is expected to return Nothing.
        Assert.Null(v.Validate())
        v.setLienNumber("2")
        Dim lien As TitleLien = v.Validate()
        Assert.Equal(0, lien.Released)
        Assert.Null(lien.ReleaseDateTime)
        Dim noTitle As New TitleLiensValidator
        noTitle.setLienNumber("3")
        ' The released flag alone is expected to give Released 1, and without setLienTitleID the
        ' TitleID stays Nothing.
        noTitle.setLienReleased(True)
        Dim released As TitleLien = noTitle.Validate()
        Assert.Null(released.TitleID)
        Assert.Equal(1, released.Released)
    End Sub

End Class
