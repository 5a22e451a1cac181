''' <summary>
''' Text that is too long is cut to fit and a log entry is added to the caller's list. The address
''' and related-document validators reject such text instead.
''' </summary>
Public Class SubdivisionsValidator

#Region "Fields"

    Enum Field
        CityID
        SubdivisionName
        SubCode
        Twp
        Rge
        Sec
        Condo
        JurisdictionID
        Description
    End Enum

    Private iCityID As Integer = 0
    Private sSubdivisionName As String = String.Empty
    Private sSubCode As String = String.Empty
    Private sTwp As String = ""
    Private sRge As String = ""
    Private sSec As String = ""
    Private bCondo As Boolean = False
    Private iJurisdictionId As Integer = 0
    Private sDescription As String = String.Empty

#End Region

#Region "Setters"

    Public Sub setCityID(ByVal CityID As Integer)
        iCityID = CityID
    End Sub

    ''' <summary>
    ''' SubdivisionName must not be Nothing. l is the only place a truncation is recorded, so the
    ''' caller has to keep the list. Example: an 85-character name is stored as its first 70
    ''' characters, and one log entry records both the old and new values.
    ''' </summary>
    Public Sub setSubdivisionName(ByVal SubdivisionName As String, ByVal l As List(Of ConversionStorage.Domain.ConversionLog))

        If SubdivisionName.Length > 70 Then

            sSubdivisionName = SubdivisionName.Substring(0, 70)

            ' This entry carries no document: DocID is 0 and DocNumber is empty. It is filed under
            ' the Lookups section as a Truncation event.
            Dim newLog As New ConversionStorage.Domain.ConversionLog With {.DocID = 0, _
                                                                           .DocNumber = String.Empty, _
                                                                           .OriginalValue = SubdivisionName, _
                                                                           .NewValue = sSubdivisionName, _
                                                                           .Exception = String.Empty, _
                                                                           .InnerException = String.Empty, _
                                                                           .Comment = "Truncating Subdivision name", _
                                                                           .ConversionSection = GlobalMethods.ConversionSections.Lookups.ToString, _
                                                                           .Type = GlobalMethods.EventType.Truncation.ToString}
            l.Add(newLog)

        Else

            sSubdivisionName = SubdivisionName

        End If

    End Sub

    ''' <summary>
    ''' n is used only in the text of the log comment. SubCode must not be Nothing.
    ''' </summary>
    Public Sub setSubCode(ByVal SubCode As String, ByVal n As String, ByVal l As List(Of ConversionStorage.Domain.ConversionLog))

        If SubCode.Length > 10 Then

            ' Example: "ABCDEFGHIJKL" has 12 characters and is stored as "ABCDEFGHIJ". The full
            ' original value goes into the log.
            sSubCode = SubCode.Substring(0, 10)

            Dim newLog As New ConversionStorage.Domain.ConversionLog With {.DocNumber = String.Empty, _
                                                                           .DocID = 0, _
                                                                           .OriginalValue = SubCode, _
                                                                           .NewValue = sSubCode, _
                                                                           .Exception = String.Empty, _
                                                                           .InnerException = String.Empty, _
                                                                           .Comment = "Truncating Subdivision code for " & n, _
                                                                           .ConversionSection = GlobalMethods.ConversionSections.Lookups.ToString, _
                                                                           .Type = GlobalMethods.EventType.Truncation.ToString}
            l.Add(newLog)


        Else
            sSubCode = SubCode

        End If

    End Sub

    Public Sub setTwp(ByVal Twp As String)

    End Sub

    Public Sub setRge(ByVal Rge As String)

    End Sub

    Public Sub setSec(ByVal Sec As String)

    End Sub

    Public Sub setCondo(ByVal Condo As Boolean)

    End Sub

    Public Sub setJurisdictionID(ByVal JurisdictionID As Integer)

    End Sub

    Public Sub setDescription(ByVal Description As String, ByVal n As String, ByVal l As List(Of ConversionStorage.Domain.ConversionLog))

        ' Example: a 60-character description keeps its first 50 characters. Shorter or equal
        ' values are stored unchanged and nothing is logged.
        If Description.Length > 50 Then

            sDescription = Description.Substring(0, 50)

            Dim newLog As New ConversionStorage.Domain.ConversionLog With {.DocID = 0, _
                                                                           .DocNumber = String.Empty, _
                                                                           .OriginalValue = Description, _
                                                                           .NewValue = sDescription, _
                                                                           .Exception = String.Empty, _
                                                                           .InnerException = String.Empty, _
                                                                           .Comment = "Truncatng description for subdivision " & n, _
                                                                           .ConversionSection = GlobalMethods.ConversionSections.Lookups.ToString, _
                                                                           .Type = GlobalMethods.EventType.Truncation.ToString}
            l.Add(newLog)


        Else

            sDescription = Description

        End If

    End Sub

#End Region

    ''' <summary>
    ''' No checks happen here, because the limits are applied in the setters. The result carries
    ''' only the name, the code and the description.
    ''' </summary>
    Public Function Validate() As ConversionStorage.Domain.Subdivision

        Return New ConversionStorage.Domain.Subdivision With {.Name = sSubdivisionName, _
                                                              .Code = sSubCode, _
                                                              .Description = sDescription}

    End Function

End Class
