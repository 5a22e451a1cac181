Imports ConversionStorage.Domain
''' <summary>
''' Gathers one legacy document's fields through setters. Validate builds the Document, and
''' ValidateDocInstrument builds its instrument, book and page link. Most length-limited setters
''' throw ArgumentOutOfRangeException, while Book and Page are trimmed and logged.
''' </summary>
Public Class DocumentsValidator
    ''' <summary>
    ''' Each member has an explicit number, so reordering the members does not change their numeric
    ''' values.
    ''' </summary>
    Enum Field
        DocNumber = 0
        DepartmentID = 1
        DocumentDate = 2
        RecordDateTime = 3
        CustomerID = 4
        ReceiptID = 5
        ReceivedFrom = 6
        ReturnTo = 7
        ReturnAdd1 = 8
        ReturnAdd2 = 9
        ReturnCity = 10
        ReturnState = 11
        ReturnZip = 12
        DateReturned = 13
        Pages = 14
        Paid = 15
        Notes = 16
        Consideration = 17
        UCCDesc = 18
        ReleasedBy = 19
        FileNumber = 20
        Exempt = 21
        Charged = 22
        TitleNumber = 23
        CreateDate = 24
        CreatorID = 25
        LastModDateTime = 26
        LastModID = 27
        ValidatedDate = 28
        PrintReturnLabel = 29
        eRecorded = 30
        eVendorID = 31
        NewDeptID = 32
        DocNumberPadded = 33
        ExpirationDate = 34
        MortgageAmount = 35
    End Enum
    Private sDocNumber As String = String.Empty
    Private iDeptID As Integer = 0
    Private sDocDate As String = String.Empty
    Private dtDocDate As Nullable(Of Date) = Nothing
    Private sRecDate As String = String.Empty
    Private sRecTime As String = String.Empty
    Private sRecTimeSuffix As String = String.Empty
    Private dtRecordDateTime As Date
    Private iCustID As Integer = 0
    Private iReceiptID As Integer = 0
    Private sReceivedFrom As String = String.Empty
    Private sReturnTo As String = String.Empty
    Private sReturnAdd1 As String = String.Empty
    Private sReturnAdd2 As String = String.Empty
    Private sReturnCity As String = String.Empty
    Private sReturnState As String = String.Empty
    Private sReturnZip As String = String.Empty
    Private dtDateReturned As Nullable(Of Date) = Nothing
    Private iPages As Integer = 0
    Private dPaid As Decimal = 0
    Private sNotes As String = String.Empty
    Private dConsideration As Decimal = 0
    Private sUCCDesc As String = String.Empty
    Private sReleasedBy As String = String.Empty
    Private sFileNumber As String = String.Empty
    Private bExempt As Boolean = False
    Private bCharged As Boolean = False
    Private sTitleNumber As String = String.Empty
    ''' <summary>
    ''' Defaults to the time this validator is constructed, not the time Validate runs.
    ''' </summary>
    Private dtCreateDateTime As Date = Date.Now
    Private iCreatorID As Integer = 0
    Private dtLastModDateTime As Date = Date.Now
    Private iLastModID As Integer = 0
    ''' <summary>
    ''' Assigning Nothing to a non-nullable Date gives Date.MinValue (1/1/0001), not a null.
    ''' </summary>
    Private dtValidatedDate As Date = Nothing
    Private eVendorID As Integer = 0
    Private NewDeptID As Integer = 0
    Private dtExpirationDate As Date = Nothing
    Private dMortgageAmount As Decimal = 0

#Region "Instrument and Volume Info"
    Private sBook As String = String.Empty
    Private sPage As String = String.Empty
    Private sVolCert As String = String.Empty
    Private sInstName As String = String.Empty
    Private sInstCode As String = String.Empty
#End Region
    Private iInst As Integer = 0

    ''' <summary>
    ''' DocNum must not be Nothing, because Length is read directly. Empty is accepted here, but
    ''' Validate then returns Nothing.
    ''' </summary>
    Public Sub setDocNumber(ByVal DocNum As String)
        If DocNum.Length > 20 Then
            Throw New ArgumentOutOfRangeException("DocNumber", "Docnumber must be 20 characters or fewer")
        Else
            sDocNumber = DocNum
        End If
    End Sub
    Public Sub setDepartmentID(ByVal DepartmentID As Integer)
        iDeptID = DepartmentID
    End Sub
    ''' <summary>
    ''' A parsed date wins. Without one, the text is converted only if IsDate accepts it, and
    ''' anything else is logged as an invalid entry.
    ''' </summary>
    Public Sub setDocumentDate(ByVal DocumentDate As Nullable(Of Date), ByVal value As String, ByVal d As String, ByVal l As List(Of ConversionLog))
        If IsNothing(DocumentDate) = True Then
            If IsDate(value) = True AndAlso String.IsNullOrEmpty(value) = False Then
                dtDocDate = CDate(value)
            Else
                ' The log takes the caller's document number d rather than sDocNumber, so it is
                ' correct even if setDocNumber has not run yet. Replacing "_" turns
                ' "Invalid_Entry" into "Invalid Entry".
                l.Add(New ConversionLog With {.DocNumber = d, .DocID = 0, .OriginalValue = value, .NewValue = "", .Exception = "", .InnerException = "", .Comment = "Invalid date for document date", .ConversionSection = ConversionSections.Documents.ToString, .Type = EventType.Invalid_Entry.ToString.Replace("_", " ")})
            End If
        Else
            dtDocDate = DocumentDate
        End If
    End Sub
    ''' <summary>
    ''' A missing record date becomes the 1/1/1900 placeholder, so the Document always gets a
    ''' concrete date. "1/1/1900" reads the same in month/day and day/month order.
    ''' </summary>
    Public Sub setRecordDateTime(ByVal RecordDateTime As Nullable(Of Date), ByVal value As String, ByVal d As String, ByVal l As List(Of ConversionLog))
        If IsNothing(RecordDateTime) = False Then
            dtRecordDateTime = RecordDateTime
        Else
            dtRecordDateTime = DateValue("1/1/1900")
        End If
    End Sub
    Public Sub setCustomerID(ByVal CustomerID As Integer, ByVal value As String, ByVal con As SqlClient.SqlConnection, ByVal d As String, ByVal l As List(Of ConversionLog))
        iCustID = CustomerID
    End Sub
    Public Sub setReceiptID(ByVal ReceiptID As Integer, ByVal value As String, ByVal d As String, ByVal l As List(Of ConversionLog))
    End Sub
    Public Sub setReceivedFrom(ByVal ReceivedFrom As String)
        If ReceivedFrom.Length > 50 Then
            Throw New ArgumentOutOfRangeException("ReceivedFrom", "ReceivedFrom must be 50 charaters or fewer")
        Else
            sReceivedFrom = ReceivedFrom
        End If
    End Sub
    Public Sub setReturnTo(ByVal ReturnTo As String)
        If ReturnTo.Length > 50 Then
            Throw New ArgumentOutOfRangeException("ReturnTo", "ReturnTo must be 50 characters or fewer")
        Else
            sReturnTo = ReturnTo
        End If
    End Sub
    Public Sub setReturnAdd1(ByVal returnAdd1 As String)
        If returnAdd1.Length > 50 Then
            Throw New ArgumentOutOfRangeException("ReturnAdd1", "ReturnAddress1 must be 50 characters or fewer")
        Else
            sReturnAdd1 = returnAdd1
        End If
    End Sub
    Public Sub setReturnAdd2(ByVal ReturnAdd2 As String)
        If ReturnAdd2.Length > 50 Then
            Throw New ArgumentOutOfRangeException("ReturnAdd2", "ReturnAddress2 must be 50 characters or fewer")
        Else
            sReturnAdd2 = ReturnAdd2
        End If
    End Sub
    Public Sub setReturnCity(ByVal ReturnCity As String)
        If ReturnCity.Length > 50 Then
            Throw New ArgumentOutOfRangeException("ReturnCity", "ReturnCity must be 50 charaters or fewer")
        Else
            sReturnCity = ReturnCity
        End If
    End Sub
    Public Sub setReturnState(ByVal ReturnState As String)
        ' Up to 2 characters are accepted, including an empty string, despite the message wording.
        If ReturnState.Length > 2 Then
            Throw New ArgumentOutOfRangeException("ReturnState", "ReturnState must be 2 characters")
        Else
            sReturnState = ReturnState
        End If
    End Sub
    Public Sub setReturnZip(ByVal ReturnZip As String)
        ' Only exact lengths pass, for example "12345" or "12345-6789". An empty string also
        ' throws.
        If Not (ReturnZip.Length = 5) And Not (ReturnZip.Length = 10) Then
            Throw New ArgumentOutOfRangeException("ReturnZip", "ReturnZip must be 5 or 10 characters")
        Else
            sReturnZip = ReturnZip
        End If
    End Sub
    Public Sub setDateReturned(ByVal dtm As Date)
        ' Dates on or before 1/1/1900 count as "not returned". A 1/1/1900 placeholder like the one
        ' setRecordDateTime uses therefore maps to Nothing.
        If dtm > DateValue("1/1/1900") Then
            dtDateReturned = dtm
        Else
            dtDateReturned = Nothing
        End If
    End Sub
    Public Sub setPages(ByVal Pages As Integer, ByVal value As String, ByVal d As String, ByVal l As List(Of ConversionLog))
        iPages = Pages
    End Sub
    Public Sub setPaid(ByVal Paid As Decimal, ByVal value As String, ByVal d As String, ByVal l As List(Of ConversionLog))
    End Sub
    Public Sub setNotes(ByVal Notes As String, ByVal d As String, ByVal l As List(Of ConversionLog))
        sNotes = Notes
    End Sub
    Public Sub setConsideration(ByVal Consideration As Decimal, ByVal value As String, ByVal d As String, ByVal l As List(Of ConversionLog))
        If IsNothing(Consideration) = False Then
            dConsideration = Consideration
        Else
            If String.IsNullOrEmpty(value) = False Then
                If IsNumeric(value) Then
                    dConsideration = Val(value & "")
                End If
            End If
        End If
    End Sub
    Public Sub setUCCDesc(ByVal UCCDesc As String, ByVal d As String, ByVal l As List(Of ConversionLog))
        If UCCDesc.Length > 40 Then
            Throw New ArgumentOutOfRangeException("UCCDesc", "UCCDesc must be 40 characters or fewer")
        Else
            sUCCDesc = UCCDesc
        End If
    End Sub
    Public Sub setReleasedBy(ByVal ReleasedBy As String, ByVal d As String, ByVal l As List(Of ConversionLog))
        If ReleasedBy.Length > 20 Then
            Throw New ArgumentOutOfRangeException("ReleasedBy", "ReleasedBy must be 20 characters or fewer")
        Else
            sReleasedBy = ReleasedBy
        End If
    End Sub
    Public Sub setFileNumber(ByVal FileNumber As String, ByVal d As String, ByVal l As List(Of ConversionLog))
        If FileNumber.Length > 20 Then
            Throw New ArgumentOutOfRangeException("FileNumber", "FileNumber must be 20 characters or fewer")
        Else
            sFileNumber = FileNumber
        End If
    End Sub
    Public Sub setExempt(ByVal Exempt As Boolean, ByVal value As String, ByVal d As String, ByVal l As List(Of ConversionLog))
    End Sub
    Public Sub setCharged(ByVal Charged As Boolean, ByVal value As String, ByVal d As String, ByVal l As List(Of ConversionLog))
    End Sub
    Public Sub setTitleNumber(ByVal TitleNumber As String, ByVal d As String, ByVal l As List(Of ConversionLog))
        If TitleNumber.Length > 10 Then
            Throw New ArgumentOutOfRangeException("TitleNumber", "TitleNumber must be 10 characters or fewer")
        Else
            sTitleNumber = TitleNumber
        End If
    End Sub
    Public Sub setCreateDateTime(ByVal CreateDateTime As Nullable(Of Date), ByVal value As String, ByVal d As String, ByVal l As List(Of ConversionLog))
    End Sub
    Public Sub setCreatorID(ByVal CreatorID As String, ByVal value As String, ByVal d As String, ByVal l As List(Of ConversionLog))
        ' Val returns a Double that is converted to Integer, so "12" becomes 12. Non-numeric input
        ' leaves iCreatorID unchanged (0 unless set earlier).
        If IsNumeric(CreatorID) Then
            iCreatorID = Val(CreatorID & "")
        Else
        End If
    End Sub
    Public Sub setLastModDateTime(ByVal LastModDateTime As Nullable(Of Date), ByVal value As String, ByVal d As String, ByVal l As List(Of ConversionLog))
    End Sub
    Public Sub setLastModID(ByVal LastModID As Integer, ByVal value As String, ByVal con As SqlClient.SqlConnection, ByVal d As String, ByVal l As List(Of ConversionLog))
    End Sub
    Public Sub setValidatedDate(ByVal ValidatedDate As Nullable(Of Date), ByVal value As String, ByVal d As String, ByVal l As List(Of ConversionLog))
    End Sub
    Public Sub setGetReturnLabel(ByVal GetReturnLabel As Boolean, ByVal value As String, ByVal d As String, ByVal l As List(Of ConversionLog))
    End Sub

    Public Sub seteRecorded(ByVal eRecorded As Boolean, ByVal value As String, ByVal d As String, ByVal l As List(Of ConversionLog))
    End Sub

    Public Sub seteVendorID(ByVal eVendorID As Integer, ByVal value As String, ByVal d As String, ByVal l As List(Of ConversionLog))
    End Sub
    Public Sub setExpirationDate(ByVal ExpirationDate As Nullable(Of Date), ByVal value As String, ByVal d As String, ByVal l As List(Of ConversionLog))
    End Sub
    Public Sub setMortgageAmount(ByVal MortgageAmount As Decimal, ByVal value As String, ByVal d As String, ByVal l As List(Of ConversionLog))
    End Sub

    ''' <summary>
    ''' Resolves the instrument name to an id through a database lookup on con.
    ''' </summary>
    Public Sub setInstrumentName(ByVal con As SqlClient.SqlConnection, ByVal Instrument As String, ByVal d As String, ByVal l As List(Of ConversionLog))
        sInstName = Instrument
        iInst = GlobalMethods.GetInstID(con, sInstName)
        'Unknown InstrumentNamed will come from GetInstID
        If iInst = 0 Then
            ' A 0 result means the name had no match, so the id of the "UNKNOWN" instrument is
            ' used. If that lookup also returns 0, iInst stays 0.
            iInst = GlobalMethods.GetInstID(con, "UNKNOWN")
        End If
    End Sub
    Public Sub setInstrumentCode(ByVal con As SqlClient.SqlConnection, ByVal Code As String, ByVal d As String, ByVal l As List(Of ConversionLog))
    End Sub
    ''' <summary>
    ''' Books longer than 30 characters keep their first 30, and the original and trimmed values are
    ''' logged. The log reads sDocNumber, so setDocNumber must run first for the entry to carry the
    ''' document number.
    ''' </summary>
    Public Sub setBook(ByVal Book As String, ByVal d As String, ByVal l As List(Of ConversionLog))
        If Book.Length > 30 Then
            sBook = Book.Substring(0, 30)
            l.Add(New ConversionLog With {.DocNumber = sDocNumber, .DocID = 0, .OriginalValue = Book, .NewValue = sBook, .Exception = "", .InnerException = "", .Comment = "Truncating Book ", .ConversionSection = ConversionSections.Documents.ToString, .Type = EventType.Truncation.ToString})
        Else
            sBook = Book
        End If
    End Sub
    ''' <summary>
    ''' Same rule as setBook with a 10-character limit. For example, "123456789012" is stored as
    ''' "1234567890" and logged.
    ''' </summary>
    Public Sub setPage(ByVal Page As String, ByVal d As String, ByVal l As List(Of ConversionLog))
        If Page.Length > 10 Then
            sPage = Page.Substring(0, 10)
            l.Add(New ConversionLog With {.DocNumber = sDocNumber, .DocID = 0, .OriginalValue = Page, .NewValue = sPage, .Exception = "", .InnerException = "", .Comment = "Truncating Page", .ConversionSection = ConversionSections.Documents.ToString, .Type = EventType.Truncation.ToString})
        Else
            sPage = Page
        End If
    End Sub
    Public Sub setVolume(ByVal Vol As String, ByVal d As String, ByVal l As List(Of ConversionLog))
        sVolCert = Vol
    End Sub
    ''' <summary>
    ''' Returns Nothing when no document number was set, and callers must handle that. Book, page
    ''' and instrument are not part of Document; they go through ValidateDocInstrument.
    ''' </summary>
    Public Function Validate(ByVal l As List(Of ConversionLog)) As Document
        If String.IsNullOrEmpty(sDocNumber) = False AndAlso IsNothing(dtRecordDateTime) = False Then
            Return New Document With {.DocNum = sDocNumber, .DocDate = dtDocDate, .RecDateTime = dtRecordDateTime, .DeptID = iDeptID, .ReturnTo = sReturnTo, .ReturnAddress1 = sReturnAdd1, .ReturnAddress2 = sReturnAdd2, .ReturnCity = sReturnCity, .Pages = iPages, .ReceivedFrom = sReceivedFrom, .DateReturned = dtDateReturned, .FileNumber = sFileNumber, .UCCDesc = sUCCDesc, .CustID = iCustID, .Consideration = dConsideration}
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' d is the id of the document to link to. Instrument, book and page come from the earlier
    ''' setter calls on this same instance.
    ''' </summary>
    Public Function ValidateDocInstrument(ByVal d As Integer) As DocumentInstrument
        Return New DocumentInstrument With {.DocumentId = d, .InstrumentId = iInst, .Book = sBook, .Page = sPage, .VolCert = sVolCert}
    End Function
End Class
