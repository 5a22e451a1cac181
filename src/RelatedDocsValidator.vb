Public Class RelatedDocsValidator
    Private iRelatedDocID As Integer = 0
    Private iDocID As Integer = 0
    Private iRelationID As Integer = 0
    Private sRelatedDocNumber As String = String.Empty
    Private sRelatedBook As String = String.Empty
    Private sRelatedPage As String = String.Empty
    Private bPartialRelease As Boolean = False
    Private bFullRelease As Boolean = False
    Private bReleased As Boolean = False
    Private iSortOrder As Integer = 0
    Private sRelatedVolCert As String = String.Empty

    Enum Fields
        RelatedDocID
        DocID
        RelationID
        RelatedDocNumber
        RelatedBook
        RelatedPage
        PartialRelease
        FullRelease
        Released
        SortOrder
        RelatedVolCert
    End Enum

    ''' <summary>
    ''' Only positive values are stored. If iDocID is above 0 in Validate, a successful call to this
    ''' method has been made.
    ''' </summary>
    Public Sub setDocID(ByVal docID As Integer)

        If docID > 0 Then
            iDocID = docID
        Else

            Throw New ArgumentOutOfRangeException("DocID", "DocID must be a positive integer")
        End If

    End Sub
    Public Sub setRelatedDocNumber(ByVal RelatedDoc As String)

        ' RelatedDoc must not be Nothing, because its Length is read before anything else. A value
        ' that is too long is rejected, not truncated.
        If RelatedDoc.Length > 20 Then
            Throw New ArgumentOutOfRangeException("RelatedDocNumber", "RelatedDocNumber must be 20 characters or fewer")
        End If
        sRelatedDocNumber = RelatedDoc

    End Sub
    ''' <summary>
    ''' This has no range check, so 0 or a negative ID is stored as given.
    ''' </summary>
    Public Sub setRelatedDocId(id As Integer)
        iRelatedDocID = id
    End Sub
    Public Sub setRelatedBook(ByVal Book As String)
        If Book.Length > 30 Then
            Throw New ArgumentOutOfRangeException("RelatedBook", "RelatedBook must be 30 characters or fewer")
        End If
        sRelatedBook = Book
    End Sub
    Public Sub setRelatedPage(ByVal Page As String)
        If Page.Length > 10 Then
            Throw New ArgumentOutOfRangeException("RelatedPage", "RelatedPage must be 10 characters or fewer")
        End If
        sRelatedPage = Page
    End Sub

    ''' <summary>
    ''' This returns Nothing instead of throwing when no document ID was set, so callers must check
    ''' the result for Nothing. All length limits were already enforced by the setters.
    ''' </summary>
    Public Function Validate() As ConversionStorage.Domain.RelatedDocument

        If iDocID > 0 Then
            Return New ConversionStorage.Domain.RelatedDocument With {.DocID = iDocID, _
                                                                     .RelatedDocID = iRelatedDocID, _
                                                                     .RelatedDocNumber = sRelatedDocNumber, _
                                                                     .RelatedBook = sRelatedBook, _
                                                                     .RelatedPage = sRelatedPage}

        Else

            Return Nothing

        End If

    End Function

End Class
