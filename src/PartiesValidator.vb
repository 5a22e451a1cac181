''' <summary>
''' Builds a document party. setPartyName must run with a non-null name before Validate, because
''' Validate reads the name's Length.
''' </summary>
Public Class PartiesValidator
    Dim iDocID As Integer
    Dim sPartyName As String
    Dim tPartyType As Type
    Dim iSortOrder As Integer

    Public Sub setDocNumber(ByVal DocID As Integer)
        iDocID = DocID
    End Sub

    Public Sub setPartyName(ByVal PartyName As String)
        sPartyName = PartyName
    End Sub
    Public Sub setPartyType(ByVal PartyType As Type)
        tPartyType = PartyType
    End Sub
    ''' <summary>
    ''' Zero and negative sort orders throw, and the message includes the rejected value.
    ''' </summary>
    Public Sub setSortOrder(ByVal SortOrder As Integer)
        If SortOrder > 0 Then
            iSortOrder = SortOrder
        Else
            Throw New ArgumentException("SortOrder needs to be positive: " & SortOrder)
        End If
    End Sub
    Public Function Validate() As ConversionStorage.Domain.Party
        ' A name over 70 characters is cut to its first 70. An 85-character name keeps 70
        ' characters and drops 15.
        If sPartyName.Length > 70 Then
            sPartyName = sPartyName.Substring(0, 70)
        End If
        Dim toReturn As New ConversionStorage.Domain.Party
        toReturn.DocumentID = iDocID
        toReturn.PartyName = sPartyName
        ' Converts the zero-based enum to 1-based values: Grantor (0) becomes 1 and Grantee (1)
        ' becomes 2. An unset type defaults to Grantor and stores 1.
        toReturn.PartyType = tPartyType + 1
        toReturn.SortOrder = iSortOrder
        Return toReturn
    End Function

    ''' <summary>
    ''' Inside this class, this nested Type hides System.Type, so tPartyType and setPartyType refer
    ''' to this enum.
    ''' </summary>
    Public Enum Type
        Grantor
        Grantee
    End Enum
End Class
