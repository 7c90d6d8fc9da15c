Imports System.ComponentModel

''' <summary>
''' Test helper: configures the sample database through the program's own saves, as jobs 3 to 5
''' would: provider ids for schools 10 and 20, the password, agency 1 on field 101 and agency 2 on
''' field 102, and agency 1 linked to both schools.
''' </summary>
Friend Module Setup
    Friend Sub Configure(Optional password As String = "Pass123")
        StoredProcedures.GetRegionsAndSchools(1)
        For Each school In RegionSchoolList
            If school.SchoolID = 10 OrElse school.SchoolID = 20 Then school.SchoolProviderID = 700100
        Next
        StoredProcedures.SaveSchoolProviderIdLinkRecords(RegionSchoolList)
        KinderConnectPassword = New Password With {.PasswordValue = password}
        StoredProcedures.SaveKinderConnectPassword()
        StoredProcedures.SaveAgencyUserDefinedLinkRecords(New BindingList(Of KinderConnectAgency) From {
            New KinderConnectAgency With {.AgencyId = 1, .AgencyName = "County Child Care Agency", .UserDefinedFieldId = 101},
            New KinderConnectAgency With {.AgencyId = 2, .AgencyName = "State Subsidy Agency", .UserDefinedFieldId = 102}})
        StoredProcedures.SaveAgencySchoolLinkRecords(10, New List(Of Integer) From {1})
        StoredProcedures.SaveAgencySchoolLinkRecords(20, New List(Of Integer) From {1})
    End Sub

    ''' <summary>The saved record of that type and key, or Nothing.</summary>
    Friend Function Saved(type As RecType, key As String) As ExtrasDataRecord
        Dim records = StoredProcedures.GetExtrasDataRecords(type)
        Return If(records.ContainsKey(key), records(key), Nothing)
    End Function
End Module
