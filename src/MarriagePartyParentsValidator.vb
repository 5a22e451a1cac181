Imports System.Data.SqlClient
''' <summary>
''' Collects one parent record for a marriage party through setters, and Validate then copies it
''' into a storage object. Text setters store Nothing without a check and only length-check non-null
''' values.
''' </summary>
Public Class MarriagePartyParentsValidator
    Private ParentID As Integer = 0
    Private PartyID As Integer = 0
    Private Type As Integer = 0
    Private FirstName As String = ""
    Private MiddleName As String = ""
    Private LastName As String = ""
    Private FullName As String = ""
    Private MaidenName As String = ""
    Private POB As Integer = 0
    Private POBText As String = String.Empty
    Private Location As String = ""
    Private Address As String = ""
    Private City As String = ""
    Private State As String = ""
    Private Zip As String = ""

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Zero counts as a missing party and is rejected. Once this setter has run, the parent always
    ''' points at a nonzero party.
    ''' </summary>
    Public Sub setPartyID(ByVal iPartyID As Integer)
        If iPartyID = 0 Then
            Throw New ArgumentNullException
        Else
            PartyID = iPartyID
        End If
    End Sub

    ''' <summary>
    ''' Zero is rejected as missing. Any other value is stored, negatives included.
    ''' </summary>
    Public Sub setType(ByVal iType As Integer)
        If iType = 0 Then
            Throw New ArgumentNullException
        Else
            Type = iType
        End If
    End Sub

    ''' <summary>
    ''' A string of 51 or more characters throws before the field changes, so the earlier value is
    ''' kept.
    ''' </summary>
    Public Sub setFirstName(ByVal sFirstName As String)
        If sFirstName Is Nothing Then
            FirstName = sFirstName
        Else
            If sFirstName.Length > 50 Then
                Throw New ArgumentOutOfRangeException("FirstName", "The FirstName has to be 50 characters or less")
            Else
                FirstName = sFirstName
            End If
        End If
    End Sub
    Public Sub setMiddleName(ByVal sMiddleName As String)
        If sMiddleName Is Nothing Then
            MiddleName = sMiddleName
        Else
            If sMiddleName.Length > 50 Then
                Throw New ArgumentOutOfRangeException("MiddleName", "The MiddleName has to be 50 characters or less")
            Else
                MiddleName = sMiddleName
            End If
        End If
    End Sub
    Public Sub setLastName(ByVal sLastName As String)
        If sLastName Is Nothing Then
            LastName = sLastName
        Else
            If sLastName.Length > 50 Then
                Throw New ArgumentOutOfRangeException("LastName", "The LastName has to be 50 characters or less")
            Else
                LastName = sLastName
            End If
        End If
    End Sub
    Public Sub setFullName(ByVal sFullName As String)
        If sFullName Is Nothing Then
            FullName = sFullName
        Else
            ' FullName allows 150 characters, three times the limit on each name part.
            If sFullName.Length > 150 Then
                Throw New ArgumentOutOfRangeException("FullName", "The FullName has to be 150 characters or less")
            Else
                FullName = sFullName
            End If
        End If
    End Sub

    Public Sub setMaidenName(ByVal sMaidenName As String)
        If sMaidenName Is Nothing Then
            MaidenName = sMaidenName
        Else
            If sMaidenName.Length > 100 Then
                Throw New ArgumentOutOfRangeException("MaidenName", "The MaidenName has to be 100 characters or less")
            Else
                MaidenName = sMaidenName
            End If
        End If
    End Sub


    ''' <summary>
    ''' The raw text goes into POBText and the looked-up state ID into POB. The lookup runs on the
    ''' connection the caller passes in.
    ''' </summary>
    Public Sub setPOB(sPOB As String, con As SqlConnection)
        POBText = sPOB
        POB = GetStateID(con, sPOB)
    End Sub

    Public Sub setLocation(ByVal sLocation As String)
        If sLocation Is Nothing Then
            Location = sLocation
        Else
            If sLocation.Length > 50 Then
                Throw New ArgumentOutOfRangeException("Location", "The Location has to be 50 characters or less")
            Else
                Location = sLocation
            End If
        End If
    End Sub

    Public Sub setAddress(ByVal sAddress As String)
        If sAddress Is Nothing Then
            Address = sAddress
        Else
            If sAddress.Length > 150 Then
                Throw New ArgumentOutOfRangeException("Address", "The Address has to be 150 characters or less")
            Else
                Address = sAddress
            End If
        End If
    End Sub

    Public Sub setCity(ByVal sCity As String)
        If sCity Is Nothing Then
            City = sCity
        Else
            If sCity.Length > 50 Then
                Throw New ArgumentOutOfRangeException("City", "The City has to be 50 characters or less")
            Else
                City = sCity
            End If
        End If
    End Sub

    Public Sub setState(ByVal sState As String)
        If sState Is Nothing Then
            State = sState
        Else
            If sState.Length > 10 Then
                Throw New ArgumentOutOfRangeException("State", "The State has to be 10 characters or less")
            Else
                State = sState
            End If
        End If
    End Sub

    Public Sub setZip(ByVal sZip As String)
        If sZip Is Nothing Then
            Zip = sZip
        Else
            If sZip.Length > 50 Then
                Throw New ArgumentOutOfRangeException("Zip", "The Zip has to be 50 characters or less")
            Else
                Zip = sZip
            End If
        End If
    End Sub

    Public Function Validate() As ConversionStorage.Domain.MarriagePartyParent
        ' Comparing an Integer with Nothing tests for 0. This throws when setPartyID was never
        ' called and PartyID still holds its default.
        If (PartyID = Nothing) Then
            Throw New NullReferenceException("The PartyID cannot be null")
        End If
        ' Other fields are copied as they stand. An unset string arrives as empty text, or as
        ' Nothing if a setter was given Nothing. An unset number arrives as 0.
        Dim toReturn As New ConversionStorage.Domain.MarriagePartyParent()
        toReturn.PartyID = PartyID
        toReturn.Type = Type
        toReturn.FirstName = FirstName
        toReturn.MiddleName = MiddleName
        toReturn.LastName = LastName
        toReturn.FullName = FullName
        toReturn.MaidenName = MaidenName
        toReturn.POB = POB
        toReturn.POBText = POBText
        toReturn.Location = Location
        toReturn.Address = Address
        toReturn.City = City
        toReturn.State = State
        toReturn.Zip = Zip
        Return toReturn
    End Function
End Class
