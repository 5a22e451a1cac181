Imports ConversionStorage.Domain
''' <summary>
''' The fields have no initializers, so the strings start as Nothing until their setters run.
''' </summary>
Public Class ImagesValidator
    Private iDocID As Integer
    Private sFileName As String
    Private iID As Integer
    Private iPageNumber As Integer
    Private sRelativePath As String

    Public Sub setDocID(ByVal DocID As Integer)
        ' Both zero and negative ids throw.
        If DocID > 0 Then
            iDocID = DocID
        Else
            Throw New ArgumentOutOfRangeException("Images", "DocID must be greater than zero")
        End If
    End Sub
    Public Sub setFileName(ByVal FileName As String)
        If FileName.Length > 30 Then
            Throw New ArgumentOutOfRangeException("FileName", "FileName must be 30 characters or fewer")
        Else
            sFileName = FileName
        End If
    End Sub
    Public Sub setID(ByVal ID As Integer)
        iID = ID
    End Sub
    Public Sub setPageNumber(ByVal PageNumber As Integer)
        If PageNumber > 0 Then
            iPageNumber = PageNumber
        Else
            Throw New ArgumentOutOfRangeException("PageNumber", "PageNumber must be greater than zero")
        End If
    End Sub
    Public Sub setRelativePath(ByVal RelativePath As String)
        If RelativePath.Length > 30 Then
            Throw New ArgumentOutOfRangeException("RelativePath", "RelativePath must be 30 characters or fewer")
        Else
            sRelativePath = RelativePath
        End If
    End Sub
    ''' <summary>
    ''' Returns Nothing unless the document id, a page of 1 or more, a file name and a relative path
    ''' were all set. IsNullOrEmpty covers strings never assigned. The ID is optional and defaults
    ''' to 0.
    ''' </summary>
    Public Function Validate() As Image

        If iDocID > 0 AndAlso iPageNumber > 0 AndAlso String.IsNullOrEmpty(sFileName) = False AndAlso String.IsNullOrEmpty(sRelativePath) = False Then
            Return New Image With {.ID = iID, .DocID = iDocID, .FileName = sFileName, .PageNumber = iPageNumber, .RelativePath = sRelativePath}
        Else
            Return Nothing
        End If
    End Function

End Class
