Imports ConversionStorage.Domain
''' <summary>
''' Holds one historical index page image. Setters check only sign and length; Validate does no
''' further checks.
''' </summary>
Public Class HistoricalIndexImageValidator
    Private iHistoricalIndexListingID As Integer = 0
    Private sRelativePath As String = String.Empty
    Private sFileName As String = String.Empty
    Private iPageNumber As Integer = 0

    Public Sub setIndexListingID(ByVal listingID As Integer)
        ' Zero is accepted; only negative ids throw.
        If listingID < 0 Then
            Throw New System.ArgumentOutOfRangeException("HistoricalIndexListingID", "Historical Index Listing ID must be greater than zero")
        End If
        iHistoricalIndexListingID = listingID
    End Sub
    Public Sub setRelativePath(ByVal path As String)
        ' path must not be Nothing, because Length is read directly. The limit is 30 characters.
        If path.Length > 30 Then
            Throw New ArgumentOutOfRangeException("Relative Path", "Historical Index Image relative path must be 30 characters or fewer")
        End If
        sRelativePath = path
    End Sub
    Public Sub setFileName(ByVal fileName As String)
        If fileName.Length > 30 Then
            Throw New ArgumentOutOfRangeException("File Name", "Historical Index Image file name must be 30 characters or fewer")
        End If
        sFileName = fileName
    End Sub
    Public Sub setPageNumber(ByVal page As Integer)
        ' Zero is accepted here, unlike ImagesValidator, which requires a page of at least 1.
        If page < 0 Then
            Throw New ArgumentOutOfRangeException("PageNumber", "Historical Index Image page number must be greater than zero")
        End If
        iPageNumber = page
    End Sub
    ''' <summary>
    ''' Unset fields go through as their defaults, 0 or an empty string.
    ''' </summary>
    Public Function Validate() As HistoricalIndexImage

        Return New HistoricalIndexImage With {.HistoricalIndexListingID = iHistoricalIndexListingID, .RelativePath = sRelativePath, .FileName = sFileName, .PageNumber = iPageNumber}
    End Function
End Class
