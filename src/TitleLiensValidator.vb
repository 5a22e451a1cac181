Public Class TitleLiensValidator
    Private titleId As Integer?
    Private lNumber As String
    Private line1 As String
    Private line2 As String
    Private line3 As String
    Private line4 As String
    Private lReleased As Boolean
    Private lReleaseDateTime As Date?
    Private lNotes As String
    Private lDocID As Integer?
    Private lAmount As Decimal
    Private lPages As Integer
    Private lienHolder As String
    Private lNumberOfTitles As Integer?

    ''' <summary>
    ''' Text fields start as empty strings, so Validate emits "" for any line, holder or note that
    ''' was never set.
    ''' </summary>
    Public Sub New()
        lienHolder = String.Empty
        lNumber = String.Empty
        line1 = String.Empty
        line2 = String.Empty
        line3 = String.Empty
        line4 = String.Empty
        lNotes = String.Empty
        lReleased = False
    End Sub


    Public Sub setLienNumber(ByVal nmbr As String)
        lNumber = nmbr
    End Sub

    Public Sub setLienTitleID(ByVal id As Integer)
        titleId = id
    End Sub

    Public Sub setLienReleaseDate(ByVal dt As Date)
        ' A date on or before 1 Jan 1900 counts as no release date and is stored as Nothing.
        If dt > DateValue("1/1/1900") Then
            lReleaseDateTime = dt
        Else
            lReleaseDateTime = Nothing
        End If

    End Sub

    Public Sub setLienReleased(ByVal flg As Boolean)
        lReleased = flg
    End Sub

    Public Sub setLienNotes(ByVal notes As String)
        ' Each call appends instead of replacing. Example: calling with "A" and then with "B"
        ' gives "A" & NewLine & "B".
        If Not String.IsNullOrEmpty(lNotes) Then
            lNotes = lNotes & Environment.NewLine & notes
        Else
            lNotes &= notes
        End If

    End Sub

    Public Sub setLienLine1(ByVal ln1 As String)
        line1 = ln1
    End Sub
    Public Sub setLienLine2(ln2 As String)
        line2 = ln2
    End Sub

    Public Sub setLienLine3(ByVal ln3 As String)
        line3 = ln3
    End Sub

    Public Sub setLienLine4(ByVal ln4 As String)
        line4 = ln4
    End Sub

    Public Sub setLineAmt(ByVal amt As Decimal)
        lAmount = amt
    End Sub

    Public Sub setLienHolder(ByVal lh As String)
        lienHolder = lh
    End Sub

    Public Sub setLienDocId(ByVal doc As Integer)
        ' Zero or a negative value leaves the previous ID in place, which is Nothing if it was
        ' never set.
        If doc > 0 Then
            lDocID = doc
        End If
    End Sub

    Public Function Validate() As CSA.Titles.Domain.TitleLien
        Dim tmpTitleLien = New CSA.Titles.Domain.TitleLien With {.Number = lNumber, _
                                                                 .Line1 = line1, _
                                                                 .Line2 = line2, _
                                                                 .Line3 = line3, _
                                                                 .Line4 = line4, _
                                                                 .Released = If(lReleased OrElse Not IsNothing(lReleaseDateTime), 1, 0), _
                                                                 .ReleaseDateTime = lReleaseDateTime, _
                                                                 .Notes = lNotes, _
                                                                 .DocID = lDocID, _
                                                                 .Amount = lAmount, _
                                                                 .Pages = lPages, _
                                                                 .LienHolder = lienHolder, _
                                                                 .NumberOfTitles = lNumberOfTitles, _
                                                                 .TitleID = titleId}

        ' A lien with a Nothing or empty number yields Nothing, and the object built above is
        ' dropped.
        If Not String.IsNullOrEmpty(lNumber) Then
            Return tmpTitleLien
        Else
            Return Nothing
        End If

    End Function

End Class
