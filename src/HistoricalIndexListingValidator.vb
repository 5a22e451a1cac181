Imports ConversionStorage.Domain
''' <summary>
''' Holds one historical index listing. Only the name length is checked.
''' </summary>
Public Class HistoricalIndexListingValidator
    Private sName As String = String.Empty
    Private iParentId As Integer = 0
    Private bRestricted As Boolean

    Public Sub setName(ByVal Name As String)
        If Name.Length > 100 Then
            Throw New ArgumentOutOfRangeException("Listing", "Historical Index Listing Name must be 100 characters or fewer")
        Else
            sName = Name
        End If
    End Sub
    Public Sub setParentID(ByVal parentID As Integer)
        ' The parent id is stored as given, with no range check.
        iParentId = parentID
    End Sub
    Public Sub setRestricted(ByVal restricted As Boolean)
        bRestricted = restricted
    End Sub
    ''' <summary>
    ''' bRestricted defaults to False when setRestricted is never called.
    ''' </summary>
    Function Validate() As HistoricalIndexListing

        Return New HistoricalIndexListing With {.Name = sName, .ParentID = iParentId, .Restricted = bRestricted}

    End Function


End Class
