''' <summary>
''' Shared members of the validators: the sections and event types that name a ConversionLog entry,
''' the yes-word reading of legacy flags, and the lookups that turn names into ids on the caller's
''' open connection. A lookup returns 0 when no row matches.
''' </summary>
Public Module GlobalMethods

    Public Enum ConversionSections
        Documents
        Instruments
        Lookups
        Titles
    End Enum

    Public Enum EventType
        Invalid_Entry
        Truncation
    End Enum

    ''' <summary>
    ''' Y, YES, T, TRUE and 1, in any case, are True. Any other text is False.
    ''' </summary>
    Public Function GetBool(ByVal text As String) As Boolean
        Select Case text.Trim.ToUpper
            Case "Y", "YES", "T", "TRUE", "1"
                Return True
            Case Else
                Return False
        End Select
    End Function

    Public Function GetInstID(ByVal con As SqlClient.SqlConnection, ByVal name As String) As Integer
        Return GetID(con, "SELECT ID FROM Instruments WHERE Name = @value", name)
    End Function

    Public Function GetUserID(ByVal con As SqlClient.SqlConnection, ByVal name As String) As Integer
        Return GetID(con, "SELECT ID FROM Users WHERE Name = @value", name)
    End Function

    Public Function GetStateID(ByVal con As SqlClient.SqlConnection, ByVal name As String) As Integer
        Return GetID(con, "SELECT ID FROM States WHERE Name = @value", name)
    End Function

    Public Function GetStateAbbrev(ByVal con As SqlClient.SqlConnection, ByVal abbreviation As String) As Integer
        Return GetID(con, "SELECT ID FROM States WHERE Abbreviation = @value", abbreviation)
    End Function

    Private Function GetID(ByVal con As SqlClient.SqlConnection, ByVal sql As String, ByVal value As String) As Integer
        Using cmd As New SqlClient.SqlCommand(sql, con)
            cmd.Parameters.AddWithValue("@value", value)
            Dim id As Object = cmd.ExecuteScalar()
            If id Is Nothing OrElse IsDBNull(id) Then
                Return 0
            End If
            Return CInt(id)
        End Using
    End Function

End Module
