Public Class PartyAddressValidator

    ''' <summary>
    ''' 0 means unset. Validate refuses to build an address until setPartyID has stored a non-zero
    ''' value.
    ''' </summary>
    Private iPartyID As Integer = 0
    Private sAddress1 As String = ""
    Private sAddress2 As String = ""
    Private sCity As String = ""
    Private sState As String = ""
    Private sZip As String = ""

    Enum Field
        PartyID
        Address1
        Address2
        City
        State
        Zip
    End Enum

#Region "Setters"
    Public Sub setPartyID(ByVal PartyID As Integer)
        If PartyID = 0 Then Throw New ArgumentNullException
        iPartyID = PartyID
    End Sub
    Public Sub setAddress1(ByVal Address1 As String)
        ' Nothing is accepted here and replaces the empty-string default, so the stored field can
        ' end up Nothing instead of "".
        If Address1 Is Nothing Then
            sAddress1 = Address1
        Else
            ' A value that is too long is rejected, not truncated. When this throws, the field
            ' keeps its previous value.
            If Address1.Length > 50 Then
                Throw New ArgumentOutOfRangeException("Address1", "The Address1 has to be 50 characters or less")
            End If
            sAddress1 = Address1
        End If
    End Sub
    Public Sub setAddress2(ByVal Address2 As String)
        If Address2 Is Nothing Then
            sAddress2 = Address2
        Else

            If Address2.Length > 50 Then
                Throw New ArgumentOutOfRangeException("Address2", "The Address2 has to be 50 characters or less")
            End If
            sAddress2 = Address2
        End If
    End Sub
    Public Sub setCity(ByVal City As String)
        If City Is Nothing Then
            sCity = City
        Else
            If City.Length > 50 Then
                Throw New ArgumentOutOfRangeException("City", "The City has to be 50 characters or less")
            End If
            sCity = City
        End If
    End Sub
    Public Sub setState(ByVal State As String)
        If State Is Nothing Then
            sState = State
        Else
            ' When a State is given it must be exactly two characters. An empty string is rejected
            ' here as well.
            If State.Length <> 2 Then
                Throw New ArgumentOutOfRangeException("State", "The State has to be 2 characters")
            End If
            sState = State
        End If

    End Sub
    Public Sub setZip(ByVal Zip As String)
        If Zip Is Nothing Then
            sZip = Zip
        Else
            ' A ZIP+4 with its hyphen, such as "12345-6789", is 10 characters and fits.
            If Zip.Length > 10 Then
                Throw New ArgumentOutOfRangeException("Zip", "The Zip has to be 10 characters or less")
            End If
            sZip = Zip
        End If

    End Sub
#End Region

    Public Function Validate(ByVal docID As Integer, ByVal docNum As String) As ConversionStorage.Domain.PartyAddress

        ' Every other field is optional. Only the party link is required before an address can be
        ' produced.
        If iPartyID = 0 Then
            Throw New NullReferenceException("The PartyID cannot be null")
        End If
        Return New ConversionStorage.Domain.PartyAddress With {.PartyID = iPartyID, _
                                                                 .Address1 = sAddress1, _
                                                                 .Address2 = sAddress2, _
                                                                 .City = sCity, _
                                                                 .State = sState, _
                                                                 .Zip = sZip}
    End Function
End Class
