' Stand-in for the KinderConnect web service and its token endpoint, for local runs; not the real service. (Data file model and answers.)
Imports System.Globalization
Imports System.IO
Imports System.Web.Script.Serialization

''' <summary>
''' Plain field classes hold the JSON data file, which JavaScriptSerializer maps onto ServiceData's
''' public fields; Load replaces missing lists with empty ones. GroupAgencies looks up a provider
''' group by password. ChildIDList and Attendance first check the provider's ID, password and active
''' flag through CheckProvider, then consider only children of the requested agency and provider.
''' ChildIDList matches trimmed, upper-cased first and last names and a date of birth parsed with
''' the current culture, then the invariant culture, then ISO formats. Attendance reports unknown
''' child IDs as -17 and unknown attendance types as -18; otherwise it fills the caller's accepted
''' list.
''' </summary>
Public Class AgencyEntry
    Public agencyID As Integer
    Public agencyName As String
End Class

Public Class ProviderGroupEntry
    Public password As String
    Public agencies As List(Of AgencyEntry)
End Class

Public Class ProviderEntry
    Public providerID As Integer
    Public password As String
    Public agencyIDs As List(Of Integer)
    Public active As Boolean
End Class

Public Class ChildEntry
    Public id As Integer
    Public firstName As String
    Public middleInitial As String
    Public lastName As String
    Public dateOfBirth As String ' yyyy-MM-dd
    Public agencyID As Integer
    Public providerID As Integer
End Class

''' <summary>The data file, read with JavaScriptSerializer. Unknown keys (e.g. "about") are ignored.</summary>
Public Class ServiceData
    Public clientId As String
    Public clientSecret As String
    Public providerGroups As New List(Of ProviderGroupEntry)
    Public providers As New List(Of ProviderEntry)
    Public children As New List(Of ChildEntry)

    Public Shared ReadOnly AttendanceTypes As String() = {"TimeInOut", "TotalHours", "Sick", "Excused", "Unexcused"}

    Public Shared Function Load(path As String) As ServiceData
        Dim d = New JavaScriptSerializer().Deserialize(Of ServiceData)(File.ReadAllText(path))
        If d.providerGroups Is Nothing Then d.providerGroups = New List(Of ProviderGroupEntry)
        If d.providers Is Nothing Then d.providers = New List(Of ProviderEntry)
        If d.children Is Nothing Then d.children = New List(Of ChildEntry)
        Return d
    End Function

    ''' <summary>Groupagency: the agencies of the group with that password, or -4.</summary>
    Public Function GroupAgencies(password As String) As Dictionary(Of String, Object)
        Dim g = providerGroups.FirstOrDefault(Function(x) x.password = password)
        If g Is Nothing Then
            Return New Dictionary(Of String, Object) From {
                {"requestStatusID", "-4"}, {"requestStatusText", "Invalid password"}, {"agencyList", New List(Of AgencyEntry)}}
        End If
        Return New Dictionary(Of String, Object) From {
            {"requestStatusID", "0"}, {"requestStatusText", "Success"}, {"agencyList", If(g.agencies, New List(Of AgencyEntry))}}
    End Function

    ''' <summary>-3 unknown provider, -4 password not the provider's, -10 inactive, else 0.</summary>
    Public Function CheckProvider(providerID As Integer, password As String, ByRef text As String) As Integer
        Dim p = providers.FirstOrDefault(Function(x) x.providerID = providerID)
        If p Is Nothing Then text = "Invalid provider" : Return -3
        If p.password <> password Then text = "Invalid password" : Return -4
        If Not p.active Then text = "Provider is inactive" : Return -10
        text = "Success"
        Return 0
    End Function

    Public Function ChildIDList(req As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Dim agencyID = ToInt(Field(req, "AgencyID")), providerID = ToInt(Field(req, "ProviderID"))
        ' First name, last name and date of birth decide; the middle initial is not compared.
        Dim first = Norm(Field(req, "FirstName")), last = Norm(Field(req, "LastName"))
        Dim dob As Date
        Dim dobOk = ParseDob(Field(req, "DateOfBirth"), dob)
        Dim text As String = Nothing
        Dim status = CheckProvider(providerID, Field(req, "Password"), text)
        Dim ids As New List(Of Dictionary(Of String, Object))
        If status = 0 Then
            For Each c In children.Where(Function(x) x.agencyID = agencyID AndAlso x.providerID = providerID)
                If dobOk AndAlso Norm(c.firstName) = first AndAlso Norm(c.lastName) = last AndAlso
                   Date.ParseExact(c.dateOfBirth, "yyyy-MM-dd", CultureInfo.InvariantCulture) = dob.Date Then
                    ids.Add(New Dictionary(Of String, Object) From {{"id", c.id}})
                End If
            Next
            If ids.Count = 0 Then status = -14 : text = If(dobOk, "Child not found", "Child not found (date of birth not understood)")
        End If
        Dim r As New Dictionary(Of String, Object) From {
            {"agencyID", agencyID}, {"providerID", providerID}, {"firstName", Field(req, "FirstName")},
            {"middleInitial", Field(req, "MiddleInitial")}, {"lastName", Field(req, "LastName")},
            {"childIDs", ids}, {"requestStatusID", status}, {"requestStatusText", text}}
        If dobOk Then r("dateOfBirth") = Date.SpecifyKind(dob.Date, DateTimeKind.Utc)
        Return r
    End Function

    ''' <summary>Checks an attendance upload; on 0 the accepted records come back in accepted.</summary>
    Public Function Attendance(req As Dictionary(Of String, Object), accepted As List(Of Dictionary(Of String, Object))) As Dictionary(Of String, Object)
        Dim agencyID = ToInt(Field(req, "AgencyID")), providerID = ToInt(Field(req, "ProviderID"))
        Dim text As String = Nothing
        Dim status = CheckProvider(providerID, Field(req, "Password"), text)
        Dim items As New List(Of Dictionary(Of String, Object))
        Dim list = TryCast(If(req.ContainsKey("AttendanceList"), req("AttendanceList"), Nothing), IEnumerable)
        If list IsNot Nothing Then
            For Each o In list
                Dim d = TryCast(o, Dictionary(Of String, Object))
                If d IsNot Nothing Then items.Add(d)
            Next
        End If
        If status = 0 Then
            Dim known = New HashSet(Of Integer)(children.Where(Function(x) x.agencyID = agencyID AndAlso x.providerID = providerID).Select(Function(x) x.id))
            Dim bad = items.Select(Function(i) ToInt(Field(i, "ChildID"))).Where(Function(id) Not known.Contains(id)).Distinct().ToList()
            If bad.Count > 0 Then
                status = -17 : text = "Invalid child ids;" & String.Join(",", bad)
            ElseIf items.Any(Function(i) Not AttendanceTypes.Contains(Field(i, "AttendanceType"))) Then
                status = -18 : text = "Invalid attendance type"
            Else
                For Each i In items
                    accepted.Add(New Dictionary(Of String, Object) From {
                        {"AgencyID", agencyID}, {"ProviderID", providerID}, {"ChildID", ToInt(Field(i, "ChildID"))},
                        {"AttendanceType", Field(i, "AttendanceType")}, {"AttendanceDate", Field(i, "AttendanceDate")},
                        {"TimeIn", Field(i, "TimeIn")}, {"TimeOut", Field(i, "TimeOut")},
                        {"ModifyCount", ToInt(Field(i, "ModifyCount"))}, {"Note", Field(i, "Note")}})
                Next
            End If
        End If
        Return New Dictionary(Of String, Object) From {{"requestStatusID", status}, {"requestStatusText", text}}
    End Function

    ' --- helpers ---

    Private Shared Function Field(d As Dictionary(Of String, Object), key As String) As String
        Dim v As Object = Nothing
        If d Is Nothing OrElse Not d.TryGetValue(key, v) OrElse v Is Nothing Then Return Nothing
        Return Convert.ToString(v, CultureInfo.InvariantCulture)
    End Function

    Private Shared Function ToInt(s As String) As Integer
        Dim n As Integer
        Integer.TryParse(If(s, "").Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture, n)
        Return n
    End Function

    Private Shared Function Norm(s As String) As String
        Return If(s, "").Trim().ToUpperInvariant()
    End Function

    ''' <summary>The client sends Date.ToString() in its own culture: try this machine's culture, then invariant, then ISO.</summary>
    Private Shared Function ParseDob(s As String, ByRef dob As Date) As Boolean
        If String.IsNullOrWhiteSpace(s) Then Return False
        s = s.Trim()
        Return Date.TryParse(s, CultureInfo.CurrentCulture, DateTimeStyles.AllowWhiteSpaces, dob) OrElse
               Date.TryParse(s, CultureInfo.InvariantCulture, DateTimeStyles.AllowWhiteSpaces, dob) OrElse
               Date.TryParseExact(s, {"yyyy-MM-dd", "yyyy-MM-ddTHH:mm:ss", "yyyy-MM-dd HH:mm:ss"}, CultureInfo.InvariantCulture, DateTimeStyles.None, dob)
    End Function
End Class
