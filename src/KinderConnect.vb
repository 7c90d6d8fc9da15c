Imports System.Data.SqlClient
Imports System.Runtime.InteropServices

#If CONFIG = "Debug" Then
REM define input parameter for zalnevel.
<Assembly: ZalnevelAssemblyAttribute("Debug", "156", "113",
    { _
        "100" _
    },
    { _
        "Startup" _
    },
    { _
        "Startup", "CheckIn", "OutOfSchool" _
    },
    False, "Kinder Connect (Debug)", "", "", 0)>
#Else
REM define input parameter for zalnevel.
<Assembly: ZalnevelAssemblyAttribute("Release", "156", "113",
    { _
        "100" _
    },
    { _
        "Startup" _
    },
    { _
        "Startup", "CheckIn", "OutOfSchool" _
    },
    False, "Kinder Connect", "", "", 0)>
#End If

''' <summary>
''' Payload to upload attendance
''' </summary>
Public Class UploadAttendancePayload
    Public AgencyID As Integer
    Public ProviderID As Integer
    Public Password As String
    Public AttendanceList As List(Of UploadAttendancePayloadItem)
End Class

''' <summary>
''' Payload item
''' </summary>
Public Class UploadAttendancePayloadItem
    Public ChildID As Integer
    Public AttendanceType As String
    Public AttendanceDate As String
    Public TimeIn As String
    Public TimeOut As String
    Public ModifyCount As Integer
    Public Note As String
End Class

''' <summary>
''' Agency List Response class
''' </summary>
Public Class AgencyListResponseItem
    Public agencyID As Integer
    Public agencyName As String
End Class

''' <summary>
''' Auth Response class
''' </summary>
Public Class BearerToken
    Public access_token As String
End Class

''' <summary>
''' Agency List Response class
''' </summary>
Public Class AgencyListResponse
    Public requestStatusID As String
    Public requestStatusText As String
    Public agencyList As List(Of AgencyListResponseItem)
End Class

''' <summary>
''' ChildID Response class
''' </summary>
Public Class ChildIDResponse
    Public agencyID As Integer
    Public childIDs As List(Of ChildIDResponseItem)
    Public dateOfBirth As Date
    Public firstName As String
    Public middleInitial As String
    Public lastName As String
    Public providerID As Integer
    Public requestStatusID As Integer
    Public requestStatusText As String
End Class

''' <summary>
''' ChildID Reponse List item
''' </summary>
Public Class ChildIDResponseItem
    Public id As Integer
End Class

''' <summary>
''' Upload Attendance Response class
''' </summary>
Public Class UploadAttendanceResponse
    Public requestStatusID As Integer
    Public requestStatusText As String
End Class
