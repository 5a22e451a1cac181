Imports ConversionStorage.Domain
''' <summary>
''' Builds one legal description for a document. Setters enforce field lengths, and Validate copies
''' irregular Section, Block and Lot values into Notes.
''' </summary>
Public Class LegalsValidator
    Private iDocID As Integer = 0
    Private iAbstractNumber As Integer = 0
    Private sBlock As String = String.Empty
    Private iCityID As Integer = 0
    Private sCustom1 As String = String.Empty
    Private sCustom2 As String = String.Empty
    Private sCustom3 As String = String.Empty
    Private sLegal As String = String.Empty
    Private lLegalCompare As Long = 0
    Private iLegalSort As Integer = 0
    Private sLot As String = String.Empty
    Private sNotes As String = String.Empty
    Private iPage As Integer = 0
    Private sRge As String = String.Empty
    Private sSec As String = String.Empty
    Private iSubdivisionID As Integer = 0
    Private sSurveyName As String = String.Empty
    Private sTwp As String = String.Empty

    Public Sub setDocID(ByVal DocID As Integer)
        If DocID > 0 Then
            iDocID = DocID
        Else
            ' Zero and negative ids throw, so iDocID stays 0 only if this setter never succeeded.
            Throw New ArgumentOutOfRangeException("DocID", "DocID must be greater than zero")
        End If
    End Sub
    'throw an exception if DocID is not greater than zero.
    Public Sub setAbstractNumber(ByVal AbstractNumber As Integer)
        iAbstractNumber = AbstractNumber
    End Sub
    Public Sub setBlock(ByVal Block As String)
        If Block.Length > 3 Then
            Throw New ArgumentOutOfRangeException("Block", "Block must be 3 characters or fewer")
        Else
            sBlock = Block
        End If
    End Sub
    Public Sub setCityID(ByVal CityID As Integer)
        iCityID = CityID
    End Sub
    Public Sub setCustom1(ByVal Custom1 As String)

        If Custom1.Length > 20 Then
            Throw New ArgumentOutOfRangeException("Custom1", "Custom1 must be 20 characters or fewer")
        Else
            sCustom1 = Custom1
        End If
    End Sub
    Public Sub setCustom2(ByVal Custom2 As String)
        If Custom2.Length > 20 Then
            Throw New ArgumentOutOfRangeException("Custom2", "Custom2 must be 20 characters or fewer")
        Else
            sCustom2 = Custom2
        End If
    End Sub
    Public Sub setCustom3(ByVal Custom3 As String)
        If Custom3.Length > 20 Then
            Throw New ArgumentOutOfRangeException("Custom3", "Custom3 must be 20 characters or fewer")
        Else
            sCustom3 = Custom3
        End If
    End Sub
    Public Sub setLegal(ByVal Legal As String)
        If Legal.Length > 1024 Then
            Throw New ArgumentOutOfRangeException("Legal", "Legal must be 1024 characters or fewer")
        Else
            sLegal = Legal
        End If
    End Sub
    Public Sub setLegalCompare(ByVal LegalCompare As Long)
        lLegalCompare = LegalCompare
    End Sub
    Public Sub setLegalSort(ByVal LegalSort As Integer)
        iLegalSort = LegalSort
    End Sub
    Public Sub setLot(ByVal Lot As String)
        If Lot.Length > 10 Then
            Throw New ArgumentOutOfRangeException("Lot", "Lot must be 10 characters or fewer")
        Else
            sLot = Lot
        End If
    End Sub
    Public Sub setNotes(ByVal Notes As String)
        sNotes = Notes
    End Sub
    Public Sub setPage(ByVal Page As Integer)
        iPage = Page
    End Sub
    Public Sub setRge(ByVal Rge As String)

        If Rge.Length > 7 Then
            Throw New ArgumentOutOfRangeException("Rge", "Rge must be 7 characters or fewer")
        Else
            sRge = Rge
        End If
    End Sub
    Public Sub setSec(ByVal Sec As String)

        ' Shorter values are left-padded with "0": "5" becomes "05", and an empty string becomes
        ' "00".
        If Sec.Length > 2 Then
            Throw New ArgumentOutOfRangeException("Sec", "Sec must be 2 characters padded with a leading zero")
        Else
            sSec = Sec.PadLeft(2, "0"c)
        End If
    End Sub
    Public Sub setSubdivisionID(ByVal SubdivisionID As Integer)
        iSubdivisionID = SubdivisionID

    End Sub
    Public Sub setSurveyName(ByVal SurveyName As String)
        ' Len returns 0 for Nothing, so unlike the other setters a Nothing survey name is
        ' accepted.
        If Len(SurveyName) > 256 Then
            Throw New ArgumentOutOfRangeException("SurveyName", "SurveyName must be 256 characters or fewer")
        Else
            sSurveyName = SurveyName
        End If
    End Sub
    Public Sub setTwp(ByVal Twp As String)
        If Twp.Length > 7 Then
            Throw New ArgumentOutOfRangeException("Twp", "Twp must be 7 characters or fewer")
        Else
            sTwp = Twp
        End If
    End Sub
    Public Function Validate() As Legal
        ' A DocID of 0 can only mean setDocID was never called.
        If iDocID = 0 Then
            Throw New ArgumentException("DocID needs to be set!")
        End If
        If sSec.Length > 2 AndAlso IsNumeric(sSec) = False Then
            'Write the original value of Section in notes
            If String.IsNullOrEmpty(sNotes) = False Then
                ' The new line is added only when Notes already has text, so the note never starts
                ' with a blank line.
                sNotes = sNotes & Environment.NewLine & "Section " & sSec
            Else
                sNotes = sNotes & "Section " & sSec
            End If

        ElseIf sSec.Length = 1 Then
            sSec = "0" & sSec
        End If
        ' A Block containing "," or "&" (for example "1,2") is added to Notes as "Block 1,2". The
        ' value is also kept in Block unchanged.
        If sBlock.Length > 3 Or sBlock.Contains(",") Or sBlock.Contains("&") Then
            If String.IsNullOrEmpty(sNotes) = False Then
                sNotes = sNotes & Environment.NewLine & "Block " & sBlock
            Else
                sNotes = sNotes & "Block " & sBlock
            End If
        End If
        ' Lot also counts "-" as irregular. For example, "3-5" adds "Lot 3-5" after any Section
        ' and Block lines.
        If sLot.Length > 10 Or sLot.Contains(",") Or sLot.Contains("&") Or sLot.Contains("-") Then
            If String.IsNullOrEmpty(sNotes) = False Then
                sNotes = sNotes & Environment.NewLine & "Lot " & sLot
            Else
                sNotes = sNotes & "Lot " & sLot
            End If
        End If

        Return New Legal With {.DocID = iDocID, .AbstractNumber = iAbstractNumber, .Block = sBlock, .CityID = iCityID, .Custom1 = sCustom1, .Custom2 = sCustom2, .Custom3 = sCustom3, .LegalCompare = lLegalCompare, .LegalSort = iLegalSort, .Legal = sLegal, .Lot = sLot, .Notes = sNotes, .Page = iPage, .Rge = sRge, .Sec = sSec, .SubdivisionID = iSubdivisionID, .SurveyName = sSurveyName, .Twp = sTwp}
    End Function
End Class
