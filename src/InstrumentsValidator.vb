Imports ConversionStorage.Domain
''' <summary>
''' Many defaults are held here, but Validate copies only Name and Code into the Instrument.
''' </summary>
Public Class InstrumentsValidator
    Private iBookTypeID As Integer = 0
    Private iFeeStructureID As Integer = 0
    Private sName As String = String.Empty
    Private sCode As String = String.Empty
    Private bIsDocumentType As Boolean = True
    Private sParty1 As String = String.Empty
    Private sParty2 As String = String.Empty
    Private bActive As Boolean = True
    Private bCanRelease As Boolean = False
    Private bRestricted As Boolean = False
    Private iFieldGroupID As Integer = 0
    Private bShowMainTab As Boolean = True
    Private bShowFeeTab As Boolean = True
    Private bShowRelatingTab As Boolean = True
    Private bShowLegalsTab As Boolean = True
    Private bShowExtendedTab As Boolean = True
    Private bShowAssessorTab As Boolean = True
    Private bShowCollateralTab As Boolean = True
    Private sDocLabel As String = String.Empty
    Private bLienSearch As Boolean = False
    Private iWorkflowSchemaID As Integer = 0
    Private sDocLabel2 As String = String.Empty
    Private bSalesReport As Boolean = False
    Private beRecord As Boolean = False
    Private bMortgageRegistration As Boolean = False
    Private bPT55 As Boolean = False
    Private iFileNumberGroupID As Integer = 0
    Private bHasLabelsDefined As Boolean = False
    Private ieRecordingSchemaID As Integer = 0
    Private bExportToiDoc As Boolean = False

    ''' <summary>
    ''' Names longer than 50 characters keep their first 50 and are logged. DocNumber is left empty
    ''' because an instrument is not tied to one document.
    ''' </summary>
    Public Sub setInstrumentName(ByVal Name As String, ByVal l As List(Of ConversionLog))
        If Name.Length > 50 Then
            sName = Name.Substring(0, 50)
            l.Add(New ConversionLog With {.DocNumber = "", .DocID = 0, .OriginalValue = Name, .NewValue = sName, .Exception = "", .InnerException = "", .Comment = "Truncating instrument name", .ConversionSection = ConversionSections.Instruments.ToString, .Type = EventType.Truncation.ToString})
        Else
            sName = Name
        End If
    End Sub
    ''' <summary>
    ''' n is the instrument name, used only in the log comment so the trimmed code can be traced to
    ''' its instrument. Codes keep their first 15 characters.
    ''' </summary>
    Public Sub setCode(ByVal Code As String, ByVal n As String, ByVal l As List(Of ConversionLog))
        If Code.Length > 15 Then
            sCode = Code.Substring(0, 15)
            l.Add(New ConversionLog With {.DocNumber = "", .DocID = 0, .OriginalValue = Code, .NewValue = sCode, .Exception = "", .InnerException = "", .Comment = "Truncating instrument code for " & n, .ConversionSection = ConversionSections.Instruments.ToString, .Type = EventType.Truncation.ToString})
        Else
            sCode = Code
        End If
    End Sub
    Public Function Validate() As Instrument
        Return New Instrument With {.Name = sName, .Code = sCode}
    End Function
End Class
