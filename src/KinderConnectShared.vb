Imports System.Web.Script.Serialization
Imports System.Net.Http
Imports System.Data.SqlClient
Imports System.Linq


''' <summary>
''' Holds application-wide shared state, such as URLs, lists, user info and the output box,
''' alongside small formatting and output helpers that any part of the Extra can call.
''' </summary>
Friend NotInheritable Class KinderConnectShared
    ''' <summary>
    ''' Each value is an ARGB integer that OutputLine passes to Color.FromArgb. Bold and normal
    ''' variants of the same kind share one colour.
    ''' </summary>
    Public Enum OutStyle As Integer
        InfoBold = -16744448
        InfoNormal = -16744448
        HeaderBold = -16777216
        Detail = -16777216
        ErrBold = -65536
        ErrNormal = -65536
        None = -1
    End Enum

    Public Enum RecType
        RECTYPE_COMPANY_PASSWORD = 0
        RECTYPE_SCHOOL_PROVIDER_ID_LINK = 1
        RECTYPE_AGENCY_USER_DEFINED_LINK = 2
        RECTYPE_AGENCY_SCHOOL_LINK = 3
        RECTYPE_KC_CHILD_ID_CONFIRMED = 4
        RECTYPE_KC_PROVIDER_URL = 5
        RECTYPE_KC_SERVICE_URL = 6
        RECTYPE_KC_COGNITO_AUTH = 7
    End Enum

    Public Enum FrmRegionsSchoolsMode
        ChooseSchools = 0
        ConfigureSchools = 1
    End Enum

    Friend Const EXTRA_ID As Integer = 1

    Friend Const PROVIDER_URL_KEYVALUE As String = "-2"
    Friend Const SERVICE_URL_KEYVALUE As String = "-3"
    ''' <summary>
    ''' Composite format string with four arguments: the person count, the attendance record count,
    ''' where the run happened, and the agency.
    ''' </summary>
    Friend Const EVENT_LOG_FORMAT As String = "Success for {0} persons having {1} attendance records at {2} for Agency: {3}."
    Private Shared _kinderConnectProviderUrl As String
    Private Shared _KinderConnectServiceUrl As String

    ''' <summary>
    ''' These are plain shared backing fields, and nothing here validates the URLs that are set.
    ''' </summary>
    Friend Shared Property KinderConnectProviderUrl As String
        Get
            Return _kinderConnectProviderUrl
        End Get
        Set(value As String)
            _kinderConnectProviderUrl = value
        End Set
    End Property

    Friend Shared Property KinderConnectServiceUrl As String
        Get
            Return _KinderConnectServiceUrl
        End Get
        Set(value As String)
            _KinderConnectServiceUrl = value
        End Set
    End Property

    Friend Shared _myDataPath As String = String.Empty
    Private Shared _computerName As String = String.Empty

    ''' <summary>
    ''' AgencyList is Nothing until something assigns it, whereas RegionSchoolList starts as an
    ''' empty list.
    ''' </summary>
    Friend Shared AgencyList As ComponentModel.BindingList(Of KinderConnectAgency)
    Friend Shared RegionSchoolList As ComponentModel.BindingList(Of RegionSchool) = New ComponentModel.BindingList(Of RegionSchool)
    Friend Shared ZalnevelUserInfoInstance As ZalnevelUserInfo
    Friend Const NULL_DATE As Date = #1/1/1900#
    Friend Shared KinderConnectPassword As Password

    ''' <summary>
    ''' Returns the area code and number joined by the number's own separator: "." if present, else
    ''' "-", else a space. For example, ("919", "555-1234") gives "919-555-1234". An area code with
    ''' an empty number gives "". Both arguments must be non-null because Trim is called on them.
    ''' </summary>
    Friend Shared Function FormatPhoneNumber(areaCode As String, number As String) As String
        areaCode = areaCode.Trim()
        number = number.Trim()
        Dim phoneNumber As String = String.Empty
        Dim separator As String = " "
        If number.Contains(".") Then
            separator = "."
        ElseIf number.Contains("-") Then
            separator = "-"
        End If

        If areaCode <> String.Empty Then
            If (number <> String.Empty) Then
                phoneNumber &= vbCrLf & areaCode & separator & number
            End If
        Else
            If (number <> String.Empty) Then
                phoneNumber = number
            End If
        End If
        ' The final Trim removes the leading line break added when an area code is present.
        Return phoneNumber.Trim()
    End Function

    ''' <summary>
    ''' The stored name is empty until SetComputerName is called.
    ''' </summary>
    Friend Shared Sub SetComputerName(value As String)
        _computerName = value
    End Sub
    Friend Shared Function GetComputerName() As String
        Return _computerName
    End Function

    Private Shared _outputTextBox As RichTextBox
    ''' <summary>
    ''' OutputLine writes nothing until a box has been supplied here.
    ''' </summary>
    Friend Shared Sub SetOutputTextBox(value As RichTextBox)
        _outputTextBox = value
    End Sub
    Friend Shared Sub OutputLine(txt As String, color As OutStyle)
        ' Ignore output to the progress screen when the text box is not ready yet
        If _outputTextBox Is Nothing Then
            Return
        End If
        txt = txt.TrimStart()
        Dim isBold = False
        Select Case color
            Case OutStyle.HeaderBold, OutStyle.InfoBold, OutStyle.ErrBold
                isBold = True
        End Select

        ' Lengths are taken before and after the append so only the new line is selected and
        ' styled. Afterwards the caret moves to the end and the box scrolls, keeping the latest
        ' line visible.
        Dim startLine = _outputTextBox.Text.Length
        _outputTextBox.AppendText(txt & Environment.NewLine)
        Dim endLine As Integer = _outputTextBox.Text.Length
        _outputTextBox.SelectionStart = startLine
        _outputTextBox.SelectionLength = endLine - startLine
        ' A new Font derived from the box's base font is created on every call.
        Dim newFont As Font = Nothing
        If isBold Then
            newFont = New Font(_outputTextBox.Font, FontStyle.Bold)
        Else
            newFont = New Font(_outputTextBox.Font, FontStyle.Regular)
        End If

        _outputTextBox.SelectionFont = newFont
        _outputTextBox.SelectionColor = System.Drawing.Color.FromArgb(CInt(color))
        _outputTextBox.SelectionStart = _outputTextBox.Text.Length
        _outputTextBox.ScrollToCaret()
    End Sub
    ''' <summary>
    ''' Returns only the inner exception's message and never the outer one. It returns
    ''' "&lt;Empty&gt;" when ex or its inner exception is Nothing, or when the inner message is
    ''' empty.
    ''' </summary>
    Friend Shared Function GetInnerExceptionMessage(ex As Exception) As String
        Dim result As String
        If ex IsNot Nothing AndAlso ex.InnerException IsNot Nothing AndAlso Not String.IsNullOrEmpty(ex.InnerException.Message) Then
            result = ex.InnerException.Message
        Else
            result = "<Empty>"
        End If
        Return result
    End Function


End Class
