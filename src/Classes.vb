' Defines data holders used across the program: a password row, user details, schools with their
' regions, agency settings, child records, user-defined field definitions, generic key and data
' rows, and web-service responses. Most types expose private fields through simple properties.
' Several pair an editable value with an AsLoaded copy that is set separately, and nothing here
' keeps the two in step. RegionSchool and ExtrasDataRecord are what the attendance uploader reads:
' a school's Selected and SchoolID decide what is processed, and ExtrasDataRecord's Data1 and
' Data2 carry the mapping values. Option Strict On means any narrowing conversion in this file
' must be written explicitly.
Option Explicit On
Option Strict On

Imports System.Collections.Generic


''' <summary>
''' Holds one password row: PK identifies it and is -1 until assigned, PasswordValue is the current
''' text and AsLoadedPassword a second copy; both strings start empty rather than Nothing.
''' </summary>
Friend NotInheritable Class Password
    Public Sub New()
    End Sub

    Private _pk As Integer = -1

    Public Property PK() As Integer
        Get
            Return _pk
        End Get
        Set(ByVal Value As Integer)
            _pk = Value
        End Set
    End Property

    Private _password As String = String.Empty

    Public Property PasswordValue() As String
        Get
            Return _password
        End Get
        Set(ByVal Value As String)
            _password = Value
        End Set
    End Property

    Private _asLoadedPassword As String = String.Empty

    Public Property AsLoadedPassword() As String
        Get
            Return _asLoadedPassword
        End Get
        Set(ByVal Value As String)
            _asLoadedPassword = Value
        End Set
    End Property
End Class

''' <summary>
''' Uses public fields rather than properties. The string fields start empty, and FullName would
''' treat Nothing the same way, since VB string comparison counts Nothing as equal to an empty
''' string.
''' </summary>
Friend NotInheritable Class ZalnevelUserInfo
    Public UserId As Integer
    Public Title As String = String.Empty
    Public PersonId As Integer
    Public Identifier As String = String.Empty
    Public UserName As String = String.Empty
    Public UserGroupTID As Integer
    Public IsActive As Boolean
    Public FirstName As String = String.Empty
    Public MiddleInit As String = String.Empty
    Public LastName As String = String.Empty
    ''' <summary>
    ''' Builds "Last, First Middle" and drops empty parts. First "Ann", MiddleInit "B" and Last
    ''' "Cole" give "Cole, Ann B"; Last alone gives "Cole"; MiddleInit "B" alone gives " B", because
    ''' the initial is always prefixed with a space; all three empty give an empty string.
    ''' </summary>
    Public ReadOnly Property FullName() As String
        Get
            Dim fn As String = String.Empty

            If MiddleInit <> String.Empty Then
                fn = " " & MiddleInit
            End If

            If FirstName <> String.Empty Then
                fn = FirstName & fn
            End If

            If LastName <> String.Empty AndAlso fn <> String.Empty Then
                fn = LastName & ", " & fn
            ElseIf LastName <> String.Empty AndAlso fn = String.Empty Then
                fn = LastName
            End If

            Return fn
        End Get
    End Property
End Class

''' <summary>
''' One school with its region and contact details. Selected decides whether the attendance upload
''' includes it, and ToString returns SchoolName so that lists bound to these objects show the name.
''' </summary>
Friend NotInheritable Class RegionSchool
    Private _pk As Integer = -1
    Private _selected As Boolean
    Private _regionID As Integer
    Private _regionCode As String = String.Empty
    Private _regionName As String = String.Empty
    Private _regionSortOrder As Integer
    Private _schoolID As Integer
    Private _schoolCode As String = String.Empty
    Private _schoolName As String = String.Empty
    Private _schoolSortOrder As Integer
    Private _address1 As String = String.Empty
    Private _address2 As String = String.Empty
    Private _city As String = String.Empty
    Private _region As String = String.Empty
    Private _postalCode As String = String.Empty
    Private _areaCode1 As String = String.Empty
    Private _phoneNumber1 As String = String.Empty
    Private _areaCode2 As String = String.Empty
    Private _phoneNumber2 As String = String.Empty
    Private _areaCodeFax As String = String.Empty
    Private _faxNumber As String = String.Empty
    ''' <summary>
    ''' _schoolProviderID and _asLoadedschoolProviderID start at 0, unlike _pk, which starts at -1.
    ''' </summary>
    Private _schoolProviderID As Integer
    Private _asLoadedschoolProviderID As Integer

    Public Overrides Function ToString() As String
        Return SchoolName
    End Function

    Public Property PK() As Integer
        Get
            Return _pk
        End Get
        Set(ByVal Value As Integer)
            _pk = Value
        End Set
    End Property

    ''' <summary>
    ''' The uploader processes a school only when this is True.
    ''' </summary>
    Public Property Selected() As Boolean
        Get
            Return _selected
        End Get
        Set(ByVal Value As Boolean)
            _selected = Value
        End Set
    End Property

    Public Property RegionID() As Integer
        Get
            Return _regionID
        End Get
        Set(ByVal Value As Integer)
            _regionID = Value
        End Set
    End Property

    Public Property RegionCode() As String
        Get
            Return _regionCode
        End Get
        Set(ByVal Value As String)
            _regionCode = Value
        End Set
    End Property

    Public Property RegionName() As String
        Get
            Return _regionName
        End Get
        Set(ByVal Value As String)
            _regionName = Value
        End Set
    End Property

    Public Property RegionSortOrder() As Integer
        Get
            Return _regionSortOrder
        End Get
        Set(ByVal Value As Integer)
            _regionSortOrder = Value
        End Set
    End Property

    ''' <summary>
    ''' The uploader turns this into text to key the provider-ID dictionary and compares it as a
    ''' number with ExtrasDataRecord.SchoolId.
    ''' </summary>
    Public Property SchoolID() As Integer
        Get
            Return _schoolID
        End Get
        Set(ByVal Value As Integer)
            _schoolID = Value
        End Set
    End Property

    Public Property SchoolCode() As String
        Get
            Return _schoolCode
        End Get
        Set(ByVal Value As String)
            _schoolCode = Value
        End Set
    End Property

    Public Property SchoolName() As String
        Get
            Return _schoolName
        End Get
        Set(ByVal Value As String)
            _schoolName = Value
        End Set
    End Property

    Public Property SchoolSortOrder() As Integer
        Get
            Return _schoolSortOrder
        End Get
        Set(ByVal Value As Integer)
            _schoolSortOrder = Value
        End Set
    End Property

    Public Property Address1() As String
        Get
            Return _address1
        End Get
        Set(ByVal Value As String)
            _address1 = Value
        End Set
    End Property

    Public Property Address2() As String
        Get
            Return _address2
        End Get
        Set(ByVal Value As String)
            _address2 = Value
        End Set
    End Property

    Public Property City() As String
        Get
            Return _city
        End Get
        Set(ByVal Value As String)
            _city = Value
        End Set
    End Property

    Public Property Region() As String
        Get
            Return _region
        End Get
        Set(ByVal Value As String)
            _region = Value
        End Set
    End Property

    Public Property PostalCode() As String
        Get
            Return _postalCode
        End Get
        Set(ByVal Value As String)
            _postalCode = Value
        End Set
    End Property

    Public Property AreaCode1() As String
        Get
            Return _areaCode1
        End Get
        Set(ByVal Value As String)
            _areaCode1 = Value
        End Set
    End Property

    Public Property PhoneNumber1() As String
        Get
            Return _phoneNumber1
        End Get
        Set(ByVal Value As String)
            _phoneNumber1 = Value
        End Set
    End Property

    Public Property AreaCode2() As String
        Get
            Return _areaCode2
        End Get
        Set(ByVal Value As String)
            _areaCode2 = Value
        End Set
    End Property

    Public Property PhoneNumber2() As String
        Get
            Return _phoneNumber2
        End Get
        Set(ByVal Value As String)
            _phoneNumber2 = Value
        End Set
    End Property

    Public Property AreaCodeFax() As String
        Get
            Return _areaCodeFax
        End Get
        Set(ByVal Value As String)
            _areaCodeFax = Value
        End Set
    End Property

    Public Property FaxNumber() As String
        Get
            Return _faxNumber
        End Get
        Set(ByVal Value As String)
            _faxNumber = Value
        End Set
    End Property

    Public Property SchoolProviderID() As Integer
        Get
            Return _schoolProviderID
        End Get
        Set(ByVal Value As Integer)
            _schoolProviderID = Value
        End Set
    End Property

    Public Property AsLoadedschoolProviderID() As Integer
        Get
            Return _asLoadedschoolProviderID
        End Get
        Set(ByVal Value As Integer)
            _asLoadedschoolProviderID = Value
        End Set
    End Property

    ''' <summary>
    ''' Prefixes the code when one is set: code "N" with name "North" gives "N - North", while an
    ''' empty or Nothing code gives just "North".
    ''' </summary>
    Public ReadOnly Property DisplayRegion() As String
        Get
            If RegionCode <> String.Empty Then
                Return RegionCode & " - " & RegionName
            Else
                Return RegionName
            End If
        End Get
    End Property

    ''' <summary>
    ''' Same rule as DisplayRegion, using SchoolCode and SchoolName.
    ''' </summary>
    Public ReadOnly Property DisplaySchool() As String
        Get
            If SchoolCode <> String.Empty Then
                Return SchoolCode & " - " & SchoolName
            Else
                Return SchoolName
            End If
        End Get
    End Property
End Class

''' <summary>
''' Agency settings row: AgencyName and UserDefinedFieldId each have an AsLoaded copy, while
''' AgencyId and UdfName have none. ToString returns AgencyName for list display.
''' </summary>
Friend NotInheritable Class KinderConnectAgency
    Public Sub New()
    End Sub

    Private _pk As Integer = -1
    Private _agencyName As String = String.Empty
    ''' <summary>
    ''' AgencyId and both field IDs start at -1, so an agency object that was never filled differs
    ''' from one with ID 0.
    ''' </summary>
    Private _agencyId As Integer = -1
    Private _userDefinedFieldId As Integer = -1
    Private _asLoadedUserDefinedFieldId As Integer = -1
    Private _asLoadedAgencyName As String = String.Empty
    Private _udfName As String = String.Empty

    Public Overrides Function ToString() As String
        Return AgencyName
    End Function

    Public Property PK() As Integer
        Get
            Return _pk
        End Get
        Set(ByVal Value As Integer)
            _pk = Value
        End Set
    End Property

    Public Property AgencyName() As String
        Get
            Return _agencyName
        End Get
        Set(ByVal Value As String)
            _agencyName = Value
        End Set
    End Property

    Public Property AgencyId() As Integer
        Get
            Return _agencyId
        End Get
        Set(ByVal Value As Integer)
            _agencyId = Value
        End Set
    End Property

    Public Property UserDefinedFieldId() As Integer
        Get
            Return _userDefinedFieldId
        End Get
        Set(ByVal Value As Integer)
            _userDefinedFieldId = Value
        End Set
    End Property

    Public Property AsLoadedUserDefinedFieldId() As Integer
        Get
            Return _asLoadedUserDefinedFieldId
        End Get
        Set(ByVal Value As Integer)
            _asLoadedUserDefinedFieldId = Value
        End Set
    End Property

    Public Property AsLoadedAgencyName() As String
        Get
            Return _asLoadedAgencyName
        End Get
        Set(ByVal Value As String)
            _asLoadedAgencyName = Value
        End Set
    End Property

    Public Property UdfName() As String
        Get
            Return _udfName
        End Get
        Set(ByVal Value As String)
            _udfName = Value
        End Set
    End Property
End Class

''' <summary>
''' Child record with name, birth date, a child ID and a confirmation flag. The child ID and the
''' confirmation each keep an AsLoaded value beside the current one, and each has its own PK field.
''' </summary>
Friend NotInheritable Class KcPcChild

    Public Sub New()
    End Sub

    Private _pcPersonID As Integer = -1

    Public Property PcPersonId() As Integer
        Get
            Return _pcPersonID
        End Get
        Set(ByVal Value As Integer)
            _pcPersonID = Value
        End Set
    End Property

    Private _pcFirst As String = String.Empty

    Public Property PcFirst() As String
        Get
            Return _pcFirst
        End Get
        Set(ByVal Value As String)
            _pcFirst = Value
        End Set
    End Property

    Private _pcMiddle As String = String.Empty

    Public Property PcMiddle() As String
        Get
            Return _pcMiddle
        End Get
        Set(ByVal Value As String)
            _pcMiddle = Value
        End Set
    End Property

    Private _pcLast As String = String.Empty

    Public Property PcLast() As String
        Get
            Return _pcLast
        End Get
        Set(ByVal Value As String)
            _pcLast = Value
        End Set
    End Property

    ''' <summary>
    ''' Formats "Last First, Middle": Last "Cole", First "Ann" and Middle "B" give "Cole Ann, B",
    ''' and an empty middle name still leaves the trailing ", ".
    ''' </summary>
    Public ReadOnly Property FullName() As String
        Get
            Return PcLast & " " & PcFirst & ", " & PcMiddle
        End Get
    End Property

    ''' <summary>
    ''' Starts at Constants.NullDate rather than at DateTime's default value.
    ''' </summary>
    Private _pcDob As DateTime = Constants.NullDate

    Public Property PcDob() As DateTime
        Get
            Return _pcDob
        End Get
        Set(ByVal Value As DateTime)
            _pcDob = Value
        End Set
    End Property

    Private _pk_PcKcChildIdUDF As Integer = -1

    Public Property PK_PcKcChildIdUDF() As Integer
        Get
            Return _pk_PcKcChildIdUDF
        End Get
        Set(ByVal Value As Integer)
            _pk_PcKcChildIdUDF = Value
        End Set
    End Property

    ''' <summary>
    ''' AsLoadedPcKcChildId and PcKcChildId both start at -1 and are set independently of each
    ''' other.
    ''' </summary>
    Private _asLoadedPcKcChildId As Integer = -1

    Public Property AsLoadedPcKcChildId() As Integer
        Get
            Return _asLoadedPcKcChildId
        End Get
        Set(ByVal Value As Integer)
            _asLoadedPcKcChildId = Value
        End Set
    End Property

    Private _pcKcChildId As Integer = -1

    Public Property PcKcChildId() As Integer
        Get
            Return _pcKcChildId
        End Get
        Set(ByVal Value As Integer)
            _pcKcChildId = Value
        End Set
    End Property

    Private _pk_ConfirmedRecord As Integer = -1

    Public Property PK_ForConfirmedRecord() As Integer
        Get
            Return _pk_ConfirmedRecord
        End Get
        Set(ByVal Value As Integer)
            _pk_ConfirmedRecord = Value
        End Set
    End Property

    ''' <summary>
    ''' Typed Object, so it can be Nothing as well as a Boolean, a third state that IsConfirmed, a
    ''' plain Boolean defaulting to False, cannot hold.
    ''' </summary>
    Private _asLoadedIsConfirmed As Object = Nothing

    Public Property AsLoadedIsConfirmed() As Object
        Get
            Return _asLoadedIsConfirmed
        End Get
        Set(ByVal Value As Object)
            _asLoadedIsConfirmed = Value
        End Set
    End Property

    Private _isConfirmed As Boolean

    Public Property IsConfirmed() As Boolean
        Get
            Return _isConfirmed
        End Get
        Set(ByVal Value As Boolean)
            _isConfirmed = Value
        End Set
    End Property

End Class

''' <summary>
''' One user-defined field definition: its ID and sort order start at -1, its description and
''' tooltip start empty, and UserDefinedActive starts False.
''' </summary>
Friend NotInheritable Class UserDefinedField
    Public Sub New()
    End Sub

    Private _userDefinedFieldId As Integer = -1

    Public Property UserDefinedFieldId() As Integer
        Get
            Return _userDefinedFieldId
        End Get
        Set(ByVal Value As Integer)
            _userDefinedFieldId = Value
        End Set
    End Property

    Private _userDefinedDescription As String = String.Empty

    Public Property UserDefinedDescription() As String
        Get
            Return _userDefinedDescription
        End Get
        Set(ByVal Value As String)
            _userDefinedDescription = Value
        End Set
    End Property

    Private _userDefinedSortOrder As Integer = -1

    Public Property UserDefinedSortOrder() As Integer
        Get
            Return _userDefinedSortOrder
        End Get
        Set(ByVal Value As Integer)
            _userDefinedSortOrder = Value
        End Set
    End Property

    Private _userDefinedToolTip As String = String.Empty

    Public Property UserDefinedToolTip() As String
        Get
            Return _userDefinedToolTip
        End Get
        Set(ByVal Value As String)
            _userDefinedToolTip = Value
        End Set
    End Property

    Private _userDefinedActive As Boolean

    Public Property UserDefinedActive() As Boolean
        Get
            Return _userDefinedActive
        End Get
        Set(ByVal Value As Boolean)
            _userDefinedActive = Value
        End Set
    End Property

End Class

''' <summary>
''' Generic row whose meaning depends on where it is used. In the uploader's dictionaries, Data1
''' holds a provider ID, an agency key or a field ID as text, and Data2 holds an agency name. Data1
''' and Data2 start empty, KeyValue starts as Nothing, and the numeric fields start at 0.
''' </summary>
Friend NotInheritable Class ExtrasDataRecord
    Public ExtrasDataId_Pk As Integer
    Public ExtraID As Integer
    ''' <summary>
    ''' A Byte, so it holds only values from 0 to 255.
    ''' </summary>
    Public RecordType As Byte
    Public SchoolId As Integer
    Public KeyValue As String

    Public Data1 As String = String.Empty
    Public Data2 As String = String.Empty
End Class

Friend NotInheritable Class RequestChildIdResponse
    ''' <summary>
    ''' 99 is the value before any response is stored; RequestStatusIdDescription gives it a fixed
    ''' text.
    ''' </summary>
    Public RequestStatusId As Integer = 99
    Public RequestStatusText As String = String.Empty

    ''' <summary>
    ''' Created empty together with the object, so callers can add to it or count it without a
    ''' Nothing check.
    ''' </summary>
    Public ChildIdList As New List(Of Integer)

    ''' <summary>
    ''' Returns fixed text for 99 and 100 and otherwise passes RequestStatusText through; for
    ''' example, status 5 with text "Done" returns "Done".
    ''' </summary>
    Public ReadOnly Property RequestStatusIdDescription() As String
        Get

            Select Case RequestStatusId
                Case 99 ' Sort of means HTTP GET call unable to be made
                    Return "Response not provided or Web Service call timed out"
                Case 100 'Timeout error
                    Return "The operation has timed out"
                Case Else
                    Return RequestStatusText
            End Select
        End Get
    End Property
End Class

''' <summary>
''' Has the same defaults as RequestChildIdResponse, status 99 and empty text, but no description
''' property, so callers read the raw fields.
''' </summary>
Friend NotInheritable Class TransmitAttendanceResponse
    Public RequestStatusID As Integer = 99
    Public RequestStatusText As String = String.Empty
End Class

''' <summary>
''' Holds only a public school ID field, which is 0 by default; the parameterless constructor does
''' nothing.
''' </summary>
Friend NotInheritable Class SchoolAttendanceData
    Public _schoolID As Integer

    Public Sub New()
    End Sub
End Class
