Imports CSA.Titles.Domain

''' <summary>
''' Collects one legacy title record through its setters, then Validate builds the Title entry.
''' Fields are never cleared here, so use one instance per record. Otherwise unset fields carry over
''' from the previous record and guiComments keeps growing.
''' </summary>
Public Class TitlesValidator

#Region "Members"

    ''' <summary>
    ''' Text fields start as String.Empty rather than Nothing, so a skipped setter still gives
    ''' IsNullOrEmpty and Val an empty string. The nullable dates and amounts stay Nothing to mean
    ''' absent.
    ''' </summary>
    Dim titleNum As String = String.Empty
    Dim docNum As String = String.Empty
    Dim docID As Integer? = Nothing
    Dim issueDate As String = String.Empty
    Dim issueTime As String = String.Empty
    Dim dtIssueDate As Date? = Nothing
    Dim make As String = String.Empty
    Dim make2 As String = String.Empty
    Dim model As String = String.Empty
    Dim sYear As String = String.Empty
    Dim sVin As String = String.Empty
    Dim bodyStyle As String = String.Empty
    Dim newOrUsed As String = String.Empty
    Dim factoryPrice As String = String.Empty
    Dim dFactoryPrice As Decimal? = Nothing
    Dim state As String = String.Empty
    Dim priorTitle As String = String.Empty
    Dim odometerRead As String = String.Empty
    Dim odometerFlag As String = String.Empty
    Dim purchaseDate As String = String.Empty
    Dim dtPurchaseDate As Date? = Nothing
    Dim fees As String = String.Empty
    Dim dFees As Decimal? = Nothing
    Dim sState As String = String.Empty
    Dim country As String = String.Empty
    Dim damageDisclosure As String = String.Empty
    Dim duplicateNum As String = String.Empty
    Dim vesselType As String = String.Empty
    Dim hullType As String = String.Empty
    Dim propType As String = String.Empty
    Dim engineType As String = String.Empty
    Dim bodyType As String = String.Empty
    Dim color1 As String = String.Empty
    Dim color2 As String = String.Empty
    Dim cancelled As String = String.Empty
    Dim cancelledDesc As String = String.Empty
    Dim cancelDate As String = String.Empty
    Dim dtCancelDate As Date? = Nothing
    Dim sellerName As String = String.Empty
    Dim seller2Name As String = String.Empty
    Dim sellerAddr1 As String = String.Empty
    Dim sellerAddr2 As String = String.Empty
    Dim sellerCity As String = String.Empty
    Dim sellerState As String = String.Empty
    Dim sellerZip As String = String.Empty
    Dim sellerZipPlus As String = String.Empty
    Dim ownerName As String = String.Empty
    Dim owner2Name As String = String.Empty
    Dim ownerAddr1 As String = String.Empty
    Dim ownerAddr2 As String = String.Empty
    Dim ownerCity As String = String.Empty
    Dim ownerState As String = String.Empty
    Dim ownerZip As String = String.Empty
    Dim ownerZipPlus As String = String.Empty
    Dim salesTax As String = String.Empty
    Dim vinInspect As String = String.Empty
    Dim notes As String = String.Empty
    Dim notes2 As String = String.Empty
    Dim notes3 As String = String.Empty
    Dim released As String = String.Empty
    Dim weight As String = String.Empty
    Dim jtwros As String = String.Empty
    Dim guiComments As String = String.Empty
    Dim branded As String = String.Empty
    Dim nr As String = String.Empty
    Dim titleType As String = String.Empty
    Dim enterDate As String = String.Empty
    Dim dtEnterDate As Date? = Nothing
    Dim outName As String = String.Empty
    Dim outAddr1 As String = String.Empty
    Dim outAddr2 As String = String.Empty
    Dim outCity As String = String.Empty
    Dim outState As String = String.Empty
    Dim outZip As String = String.Empty
    Dim outZipPlus As String = String.Empty
    Dim inName As String = String.Empty
    Dim interfaceFlag As String = String.Empty
    Dim paidDate As String = String.Empty
    Dim paidTime As String = String.Empty
    Dim dtPaidDate As Date? = Nothing
    Dim paidOper As String = String.Empty
    Dim paidStatus As String = String.Empty
    Dim refundFlag As String = String.Empty
    Dim ttlStatus As String = String.Empty
    Dim changeDue As String = String.Empty
    Dim checkNum As String = String.Empty
    Dim checkAmt As String = String.Empty
    Dim coinAmt As String = String.Empty
    Dim currAmt As String = String.Empty
    Dim otherAmt As String = String.Empty
    Dim inLieuOf As String = String.Empty
    Dim trust1 As String = String.Empty
    Dim trust2 As String = String.Empty
    Dim trust3 As String = String.Empty
    Dim trust4 As String = String.Empty
    Dim brandAlpha As String = String.Empty
    Dim brandCode As String = String.Empty
    Dim comment1 As String = String.Empty
    Dim comment2 As String = String.Empty
    Dim comment3 As String = String.Empty
    Dim mailedTo As String = String.Empty
    Dim mailInPerson As String = String.Empty
    Dim mailedDate As String = String.Empty
    Dim dtMailedDate As Date? = Nothing
    Dim mailedToName As String = String.Empty
    Dim mailedToAddr1 As String = String.Empty
    Dim mailedToAddr2 As String = String.Empty
    Dim mailedToAddr3 As String = String.Empty
    Dim mailedToCity As String = String.Empty
    Dim mailedToState As String = String.Empty
    Dim mailedToZip As String = String.Empty
    Dim mailedToZipPlus As String = String.Empty
    Dim mailedToPhone As String = String.Empty
    Dim phoneNumber As String = String.Empty
    'new stuff

    Dim titleId As Integer? = Nothing
    Dim lNumber As String = String.Empty
    Dim line1 As String = String.Empty
    Dim line2 As String = String.Empty
    Dim line3 As String = String.Empty
    Dim line4 As String = String.Empty
    Dim lReleased As Boolean = False
    Dim lReleaseDateTime As Date? = Nothing
    Dim lNotes As String = String.Empty
    Dim lDocID As Integer? = Nothing
    Dim lAmount As Decimal = 0
    Dim lPages As Integer = 0
    Dim lienHolder As String = String.Empty
    Dim lNumberOfTitles As Integer? = Nothing

#End Region

#Region "Methods"

    Public Sub setTitleNumber(ByVal num As String)
        ' A title number over 20 characters throws instead of being cut, so the caller must catch
        ' it to skip or log the record. A Nothing argument fails on .Length.
        If num.Length > 20 Then
            Throw New ArgumentOutOfRangeException("TitleNumber", "title number must be 20 characters or fewer")
        Else
            titleNum = num
        End If
    End Sub
    Public Sub setTypeCode(ByVal cd As String)
        ' Every code other than "W", in any case and including empty, is stored as "R". If this
        ' setter is never called, TypeCode stays empty, not "R".
        If cd.ToUpper <> "W" Then
            titleType = "R"
        Else
            titleType = cd.ToUpper
        End If
    End Sub
    Public Sub setDocNum(ByVal doc As String)
        docNum = doc
    End Sub
    Public Sub setDocID(ByVal id As Integer)
        docID = id
    End Sub
    Public Sub setIssueDateTime(ByVal dateTime As Date)
        dtIssueDate = dateTime
    End Sub
    Public Sub setColor1(ByVal clr As String)
        color1 = clr
    End Sub
    Public Sub setColor2(ByVal clr As String)
        color2 = clr
    End Sub
    Public Sub setMake1(ByVal mk As String)
        make = mk
    End Sub
    Public Sub setMake2(ByVal mk As String)
        make2 = mk
    End Sub
    Public Sub setYear(ByVal yr As String)
        sYear = yr
    End Sub
    Public Sub setBody(ByVal bdy As String)
        bodyType = bdy
    End Sub
    Public Sub setModel(ByVal mdl As String)
        model = mdl
    End Sub
    Public Sub setVIN(ByVal vin As String)
        sVin = vin
    End Sub
    Public Sub setNewUsed(ByVal n As String)
        ' The value is uppercased so Validate's exact "N" test also accepts "n".
        newOrUsed = n.ToUpper
    End Sub
    Public Sub setFactoryPrice(ByVal fp As Decimal)
        dFactoryPrice = fp
    End Sub
    Public Sub setState(ByVal st As String)
        sState = st
    End Sub
    Public Sub setCounty(ByVal cntry As String)
        country = cntry
    End Sub
    Public Sub setOwnerName(ByVal nm As String, ByVal tn As String, ByVal logs As List(Of ConversionStorage.Domain.ConversionLog))
        ' Names over 40 characters keep their first 40 and add one Truncation entry to logs. For
        ' example, a 45-character name loses its last 5. The log carries tn as DocNumber and DocID
        ' 0. logs is only touched when a cut happens, so nothing is added for a name that fits.
        If nm.Length > 40 Then
            Dim log As New ConversionStorage.Domain.ConversionLog
            log.DocNumber = tn
            log.DocID = 0
            log.OriginalValue = nm
            log.NewValue = nm.Substring(0, 40)
            log.Exception = String.Empty
            log.InnerException = String.Empty
            log.Comment = "Owner name too long to fit"
            log.ConversionSection = GlobalMethods.ConversionSections.Titles.ToString
            log.Type = GlobalMethods.EventType.Truncation.ToString
            ownerName = nm.Substring(0, 40)
            logs.Add(log)
        Else
            ownerName = nm
        End If
    End Sub


    Public Sub setOwner2Name(ByVal nm As String, ByVal tn As String, ByVal logs As List(Of ConversionStorage.Domain.ConversionLog))
        If nm.Length > 40 Then
            Dim log As New ConversionStorage.Domain.ConversionLog
            log.DocNumber = tn
            log.DocID = 0
            log.OriginalValue = nm
            log.NewValue = nm.Substring(0, 40)
            log.Exception = String.Empty
            log.InnerException = String.Empty
            log.Comment = "Owner 2 name too long to fit"
            log.ConversionSection = GlobalMethods.ConversionSections.Titles.ToString
            log.Type = GlobalMethods.EventType.Truncation.ToString
            owner2Name = nm.Substring(0, 40)
            logs.Add(log)
        Else
            owner2Name = nm
        End If
    End Sub
    Public Sub setOwnerAddr1(ByVal addrs As String)
        ownerAddr1 = addrs
    End Sub
    Public Sub setOwnerAddr2(ByVal addrs As String)
        ownerAddr2 = addrs
    End Sub
    Public Sub setOwnerCity(ByVal city As String)
        ' Unlike names, cities over 20 characters are not cut or logged. They throw, and the
        ' caller has to handle the record.
        If city.Length > 20 Then
            Throw New ArgumentOutOfRangeException("OwnerCity", "Owner city must be 20 characters or fewer")
        Else
            ownerCity = city
        End If
    End Sub
    Public Sub setOwnerState(ByVal st As String)
        ownerState = st
    End Sub
    Public Sub setOwnerZip(ByVal zip As String)
        ownerZip = zip
    End Sub
    Public Sub setSellerName(ByVal nm As String, ByVal tn As String, ByVal logs As List(Of ConversionStorage.Domain.ConversionLog))
        If nm.Length > 40 Then
            Dim log As New ConversionStorage.Domain.ConversionLog
            log.DocNumber = tn
            log.DocID = 0
            log.OriginalValue = nm
            log.NewValue = nm.Substring(0, 40)
            log.Exception = String.Empty
            log.InnerException = String.Empty
            log.Comment = "Seller name too long to fit"
            log.ConversionSection = GlobalMethods.ConversionSections.Titles.ToString
            log.Type = GlobalMethods.EventType.Truncation.ToString
            sellerName = nm.Substring(0, 40)
            logs.Add(log)
        Else
            sellerName = nm
        End If
    End Sub
    Public Sub setSeller2Name(ByVal nm As String, ByVal tn As String, ByVal logs As List(Of ConversionStorage.Domain.ConversionLog))
        If nm.Length > 40 Then
            Dim log As New ConversionStorage.Domain.ConversionLog
            log.DocNumber = tn
            log.DocID = 0
            log.OriginalValue = nm
            log.NewValue = nm.Substring(0, 40)
            log.Exception = String.Empty
            log.InnerException = String.Empty
            log.Comment = "Seller 2 name too long to fit"
            log.ConversionSection = GlobalMethods.ConversionSections.Titles.ToString
            log.Type = GlobalMethods.EventType.Truncation.ToString
            seller2Name = nm.Substring(0, 40)
            logs.Add(log)
        Else
            seller2Name = nm
        End If
    End Sub
    Public Sub setSellerAddr1(ByVal addrs As String)
        sellerAddr1 = addrs
    End Sub
    Public Sub setSellerAddr2(ByVal addrs As String)
        sellerAddr2 = addrs
    End Sub
    Public Sub setSellerCity(ByVal city As String)
        If city.Length > 20 Then
            Throw New ArgumentOutOfRangeException("SellerCity", "Seller city must be 20 characters or fewer")
        Else
            sellerCity = city
        End If
    End Sub
    Public Sub setSellerState(ByVal st As String)
        sellerState = st
    End Sub
    Public Sub setSellerZip(ByVal zip As String)
        sellerZip = zip
    End Sub
    Public Sub setPriorTitle(ByVal pt As String)
        priorTitle = pt
    End Sub
    Public Sub setOdometerRead(ByVal od As String)
        odometerRead = od
    End Sub
    Public Sub setOdometerFlag(ByVal flg As String)
        odometerFlag = flg
    End Sub
    Public Sub setDamageDisclosure(ByVal dd As String)
        damageDisclosure = dd
    End Sub
    Public Sub setSaleTaxNumber(ByVal stn As String)
        salesTax = stn
    End Sub
    Public Sub setFee(ByVal fee As Decimal)
        dFees = fee
    End Sub
    Public Sub setBranded(ByVal brd As String)
        branded = brd
    End Sub
    Public Sub setBrandAlpha(ByVal ba As String)
        brandAlpha = ba
    End Sub
    Public Sub setBrandCode(ByVal bc As String)
        brandCode = bc
    End Sub
    Public Sub setVinInspect(ByVal vi As String)
        vinInspect = vi
    End Sub
    Public Sub setJTWROS(ByVal jt As String)
        jtwros = jt
    End Sub
    Public Sub setNotes1(ByVal note As String)
        notes = note
    End Sub
    Public Sub setNotes2(ByVal note As String)
        notes2 = note
    End Sub
    Public Sub setNotes3(ByVal note As String)
        notes3 = note
    End Sub
    Public Sub setReleased(ByVal tf As String)
        released = tf
    End Sub
    Public Sub setReleasedDate(ByVal dt As String, ByVal dtm As DateTime)

    End Sub
    Public Sub setWeight(ByVal wt As String)
        weight = wt
    End Sub
    Public Sub setCancelled(ByVal cncld As String)
        cancelled = cncld
    End Sub
    Public Sub setCancelledDescription(ByVal desc As String)
        cancelledDesc = desc
    End Sub
    Public Sub setCancelledDate(ByVal dtm As DateTime)
        ' Dates at or before 1/1/1900 become Nothing, which covers the default Date value.
        ' "1/1/1900" reads the same whether the culture puts day or month first. Because the test
        ' is a strict >, exactly midnight 1/1/1900 is also dropped. For cancel dates this decides
        ' Cancelled in Validate.
        If dtm > DateValue("1/1/1900") Then
            dtCancelDate = dtm
        Else
            dtCancelDate = Nothing
        End If
    End Sub
    Public Sub setPurchaseDate(ByVal dtm As DateTime)
        If dtm > DateValue("1/1/1900") Then
            dtPurchaseDate = dtm
        Else
            dtPurchaseDate = Nothing
        End If
    End Sub
    Public Sub setReturnDate(ByVal dtm As DateTime)
        If dtm > DateValue("1/1/1900") Then
            dtMailedDate = dtm
        Else
            dtMailedDate = Nothing
        End If
    End Sub
    Public Sub setEnteredDate(ByVal dtm As DateTime)
        If dtm > DateValue("1/1/1900") Then
            dtEnterDate = dtm
        Else
            dtEnterDate = Nothing
        End If
    End Sub
    Public Sub setPaid(ByVal pd As String)
        paidStatus = pd
    End Sub
    Public Sub setPaidDate(ByVal dtm As DateTime)
        If dtm > DateValue("1/1/1900") Then
            dtPaidDate = dtm
        Else
            dtPaidDate = Nothing
        End If
    End Sub
    Public Sub setPaidBy(ByVal nm As String)
        paidOper = nm
    End Sub
    Public Sub setRefundFlag(ByVal flg As String)
        refundFlag = flg
    End Sub
    Public Sub setReceiptID(ByVal rcpt As String)
    End Sub
    Public Sub setDuplicateNumber(ByVal dupe As String)
        duplicateNum = dupe
    End Sub
    Public Sub setInLieuOf(ByVal lieu As String)
        inLieuOf = lieu
    End Sub
    Public Sub setTrust1(ByVal trst As String)
        trust1 = trst
    End Sub
    Public Sub setTrust2(ByVal trst As String)
        trust2 = trst
    End Sub
    Public Sub setTrust3(ByVal trst As String)
        trust3 = trst
    End Sub
    Public Sub setTrust4(ByVal trst As String)
        trust4 = trst
    End Sub
    Public Sub setComments1(ByVal cmt As String)
        comment1 = cmt
    End Sub
    Public Sub setComments2(ByVal cmt As String)
        comment2 = cmt
    End Sub
    Public Sub setCommments3(ByVal cmt As String)
        comment3 = cmt
    End Sub
    Public Sub setGUIComments(ByVal cmts As String)
        ' Each call appends one line. Only the first call skips the leading newline. For example,
        ' "A" then "B" gives "A", NewLine, "B".
        If Not String.IsNullOrEmpty(guiComments) Then
            guiComments = guiComments & Environment.NewLine & cmts
        Else
            guiComments = guiComments & cmts
        End If
    End Sub
    Public Sub setReturnToName(ByVal nm As String)
        mailedTo = nm
    End Sub
    Public Sub setReturnToAddr1(ByVal addr As String)
        mailedToAddr1 = addr
    End Sub
    Public Sub setReturnToAddr2(ByVal addr As String)
        mailedToAddr2 = addr
    End Sub
    Public Sub setReturnToAddr3(ByVal addr As String)
        mailedToAddr3 = addr
    End Sub
    Public Sub setReturnToCity(ByVal city As String)
        mailedToCity = city
    End Sub
    Public Sub setReturnToState(ByVal st As String)
        mailedToState = st
    End Sub
    Public Sub setReturntoZip(ByVal zip As String)
        mailedToZip = zip
    End Sub
    Public Sub setReturnToPhone(ByVal ph As String)
        mailedToPhone = ph
    End Sub
    Public Sub setReturnedByMail(ByVal rm As String)
    End Sub
    Public Sub setReturnedInPerson(ByVal ip As String)
    End Sub
    Public Sub setVesselType(ByVal vssl As String)
        vesselType = vssl
    End Sub
    Public Sub setHullType(ByVal hull As String)
        hullType = hull
    End Sub
    Public Sub setPropType(ByVal prop As String)
        propType = prop
    End Sub
    Public Sub setEngineType(ByVal eng As String)
        engineType = eng
    End Sub

    Public Sub setPhoneNumber(ByVal number As String)
        phoneNumber = number
    End Sub
    Public Sub setNoCharge(ByVal nc As String)
    End Sub
    Public Sub setIssuedBy(ByVal issuedBy As String)

    End Sub
    Public Sub setInspectionType(ByVal insp As String)

    End Sub
    Public Sub setCustomer(ByVal cust As String)

    End Sub
    Public Sub setReturnCustomer(ByVal cust As String)

    End Sub
    Public Sub setSurrendered(ByVal yn As String)

    End Sub
    Public Sub setSurrenderDate(ByVal dt As String, ByVal dtm As DateTime)

    End Sub
    Public Sub setSurrenderedReason(ByVal reason As String)

    End Sub
    Public Function Validate() As Title

        Dim isComplete As Integer
        ' Make, year and VIN must all be non-empty, or Validate returns Nothing and the caller
        ' gets no title for the record.
        If String.IsNullOrEmpty(make) OrElse String.IsNullOrEmpty(sYear) OrElse String.IsNullOrEmpty(sVin) Then
            isComplete = 0
        Else
            isComplete = 1
        End If
        ' The Integer flag is read as a Boolean: 0 is False and 1 is True.
        If isComplete Then
            Dim done As New Title
            done.Number = titleNum
            ' This is empty unless setTypeCode was called.
            done.TypeCode = titleType
            done.IssueDate = dtIssueDate
            done.Color1 = color1
            done.Color2 = color2
            done.Make1 = make
            done.Make2 = make2
            ' & "" turns a Nothing field into an empty string before Val. Val reads only the
            ' leading number, so "1998" gives 1998, "98A" gives 98, and "ABC" or "" give 0. A
            ' value beyond Integer range makes CInt throw OverflowException.
            done.Year = CInt(Val(sYear & ""))
            done.Body = bodyType
            done.Model = model
            done.VIN = sVin
            ' IsNew is True only when the stored code is "N". Empty or anything else gives False.
            done.IsNew = newOrUsed = "N"
            done.FactoryPrice = dFactoryPrice
            done.PurchaseDate = dtPurchaseDate
            done.State = sState
            done.Country = country
            done.PriorTitleNumber = priorTitle
            ' This yields Val's result, which is 0 when no leading number is present. CInt rounds
            ' halves to even, so "2.5" gives 2 and "3.5" gives 4.
            done.OdometerRead = CInt(Val(odometerRead & ""))
            done.OdometerFlag = odometerFlag
            done.DamageDisclose = False
            done.SalesTaxNumber = salesTax
            done.Fee = dFees
            done.Branded = branded
            done.VinInspect = False
            ' The match is exact and case-sensitive, so "jtwros" or " JTWROS" give False.
            done.JTWROS = jtwros = "JTWROS"
            done.Notes1 = notes
            done.Notes2 = notes2
            done.Notes3 = notes3
            done.Released = False
            done.ReleasedDateTime = Nothing
            ' Like Year, non-numeric text gives 0 and an out-of-range number throws
            ' OverflowException.
            done.Weight = CInt(Val(weight & ""))
            ' Cancelled follows only the presence of a cancel date after 1900. The cancelled text
            ' passed to setCancelled is not consulted.
            done.Cancelled = Not dtCancelDate Is Nothing
            done.CancelledDateTime = dtCancelDate
            done.CancelledDescription = cancelledDesc
            done.EnteredDateTime = dtEnterDate
            ' Any non-empty paid status counts as paid. The text itself is not inspected.
            done.Paid = Not (String.IsNullOrEmpty(paidStatus))
            done.PaidDateTime = dtPaidDate
            done.RefundFlag = refundFlag
            done.ReceiptID = 0
            done.DuplicateNumber = duplicateNum
            done.InLieuOfNumber = inLieuOf
            done.Trust1 = trust1
            done.Trust2 = trust2
            done.Trust3 = trust3
            done.Trust4 = trust4
            done.BrandAlpha = brandAlpha
            ' Non-numeric codes become 0, and a leading number is kept, so "12X" gives 12.
            done.BrandCode = CInt(Val(brandCode & ""))
            done.Comments1 = comment1
            done.Comments2 = comment2
            done.Comments3 = comment3
            done.GUIComments = guiComments
            done.DocID = docID ' we need to know what to blank out
            done.ReturnToName = mailedTo
            done.ReturnToAddress1 = mailedToAddr1
            done.ReturnToAddress2 = mailedToAddr2
            done.ReturnToAddress3 = mailedToAddr3
            done.ReturnToCity = mailedToCity
            done.ReturnToState = mailedToState
            done.ReturnToZip = mailedToZip
            done.ReturnToPhone = mailedToPhone
            done.ReturnedByMail = False
            done.ReturnedInPerson = False
            done.VesselType = vesselType
            done.HullType = hullType
            done.PropType = propType
            done.EngineType = engineType
            done.PhoneNumber = phoneNumber
            done.OwnerName = ownerName
            done.OwnerName2 = owner2Name
            done.OwnerAddress1 = ownerAddr1
            done.OwnerAddress2 = ownerAddr2
            done.OwnerCity = ownerCity
            done.OwnerState = ownerState
            done.OwnerZip = ownerZip
            done.SellerName = sellerName
            done.SellerAddress1 = sellerAddr1
            done.SellerAddress2 = sellerAddr2
            done.SellerCity = sellerCity
            done.SellerState = sellerState
            done.SellerZip = sellerZip
            ' A fee of zero or below gives NoCharge True. When no fee was set, dFees > 0 is
            ' Nothing, which the If operator treats as False, so NoCharge is also True.
            done.NoCharge = If(dFees > 0, False, True)
            Return done
        Else
            Return Nothing
        End If
    End Function
#End Region
End Class
