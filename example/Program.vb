''' <summary>
''' The library as a conversion program uses it. On the SQL Server named by the first argument (for
''' example the stand-in at 127.0.0.1,14330) it fills the lookup rows, converts one document with
''' its instrument link and one title, and prints them with the conversion log.
''' </summary>
Module Program
    Sub Main(ByVal args As String())
        Dim logs As New List(Of ConversionLog)
        Using con As New SqlConnection("Data Source=" & args(0) & ";User ID=conversion;Password=conversion")
            con.Open()
            AddInstrument(con, 1, "UNKNOWN")
            AddInstrument(con, 7, "WARRANTY DEED")

            Dim document As New DocumentsValidator
            document.setDocNumber("1999-000117")
            document.setDocumentDate(Nothing, "03/15/1999", "1999-000117", logs)
            document.setRecordDateTime(#3/16/1999 10:30:00 AM#, "", "1999-000117", logs)
            document.setReturnTo("FIRST TITLE CO")
            document.setInstrumentName(con, "WARRANTY DEED", "1999-000117", logs)
            document.setBook("DEED RECORDS VOLUME 1999 BOOK 0042", "1999-000117", logs)
            document.setPage("117", "1999-000117", logs)
            Print(document.Validate(logs))
            Print(document.ValidateDocInstrument(1))
        End Using

        Dim title As New TitlesValidator
        title.setTitleNumber("T0012345")
        title.setMake1("FORD")
        title.setYear("1998")
        title.setVIN("1FTRX18L1WKA12345")
        title.setOwnerName("THE ESTATE OF JONATHAN ALEXANDER WORTHINGTON III", "T0012345", logs)
        title.setFee(12.5D)
        Print(title.Validate())

        For Each entry As ConversionLog In logs
            Print(entry)
        Next
    End Sub

    Private Sub AddInstrument(ByVal con As SqlConnection, ByVal id As Integer, ByVal name As String)
        Using cmd As New SqlCommand("INSERT INTO Instruments (ID, Name) VALUES (@id, @name)", con)
            cmd.Parameters.AddWithValue("@id", id)
            cmd.Parameters.AddWithValue("@name", name)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Sub Print(ByVal item As Object)
        Console.WriteLine(item.GetType().Name)
        For Each member As Reflection.PropertyInfo In item.GetType().GetProperties()
            Console.WriteLine("  {0} = {1}", member.Name, member.GetValue(item))
        Next
    End Sub
End Module
