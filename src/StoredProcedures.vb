' Loads and saves the data behind a KinderConnect link by calling stored procedures through
' SqlDataAccessLayer, and builds the attendance upload payload from time card rows. Each method
' opens its own connection from DatabaseHelper.GetConnectionString. Most settings are extras data
' rows under EXTRA_ID, told apart by record type and read back through GetExtrasDataRecords as a
' dictionary keyed by KeyValue. Loaders fill state such as RegionSchoolList and
' KinderConnectPassword and keep an AsLoaded copy of each editable value; Save methods compare
' current values with AsLoaded and PK to pick insert, delete or update, so a load must come first.
Imports System.ComponentModel

Friend NotInheritable Class StoredProcedures

#Region " userInfo "

''' <summary>
''' Reads the user with one procedure call and copies the first row into a new ZalnevelUserInfo;
''' UserId comes from the argument, not from the row. An empty result makes Rows(0) throw.
''' DirectCast throws InvalidCastException if any of these columns is DBNull or of another type, so
''' the procedure must return non-null values of exactly these types.
''' </summary>
Friend Shared Function GetUserInfo(ByVal userId As Integer) As ZalnevelUserInfo

	Dim CurrentUserInfo As New ZalnevelUserInfo()

	Using DAL As New SqlDataAccessLayer
		DAL.CreateConnection(DatabaseHelper.GetConnectionString())
		DAL.Query = "G_ZalneVelUser_Read"
		DAL.AddParameter("@ZalneVelUserID", userId)

		Using tbl As DataTable = DAL.ExecuteDataTable
			CurrentUserInfo.UserId = userId
			CurrentUserInfo.Title = DirectCast(tbl.Rows(0)("Title"), String)
			CurrentUserInfo.Identifier = DirectCast(tbl.Rows(0)("Identifier"), String)
			CurrentUserInfo.UserName = DirectCast(tbl.Rows(0)("UserName"), String)
			CurrentUserInfo.UserGroupTID = DirectCast(tbl.Rows(0)("UserGroupTID"), Integer)
			CurrentUserInfo.IsActive = DirectCast(tbl.Rows(0)("IsActive"), Boolean)
			CurrentUserInfo.FirstName = DirectCast(tbl.Rows(0)("FirstName"), String)
			CurrentUserInfo.MiddleInit = DirectCast(tbl.Rows(0)("MiddleInit"), String)
			CurrentUserInfo.LastName = DirectCast(tbl.Rows(0)("LastName"), String)
		End Using
	End Using

	Return CurrentUserInfo

End Function


#End Region

#Region " region school list "

''' <summary>
''' Rebuilds the shared RegionSchoolList in two passes: first one RegionSchool per row returned for
''' the user, then the school provider IDs merged in from extras data. Because the list is cleared
''' first, a failed query leaves it empty or partly filled rather than holding its old contents.
''' </summary>
Friend Shared Sub GetRegionsAndSchools(ByVal userId As Integer)

	RegionSchoolList.Clear()

	Using DAL As New SqlDataAccessLayer
		DAL.CreateConnection(DatabaseHelper.GetConnectionString())
		DAL.Query = "G_Schools_GetInfoWithRegionsByUserID"
		DAL.AddParameter("@ZalneVelUserId", userId)

		Using tbl As DataTable = DAL.ExecuteDataTable
			If tbl IsNot Nothing Then
				Dim schoolItem As RegionSchool
				For i As Integer = 0 To tbl.Rows.Count - 1
					schoolItem = New RegionSchool()

					'Region
					schoolItem.RegionID = DirectCast(tbl.Rows(i)("RegionID"), Integer)
					schoolItem.RegionCode = DirectCast(tbl.Rows(i)("RegionCode"), String)
					schoolItem.RegionName = DirectCast(tbl.Rows(i)("RegionName"), String)
					schoolItem.RegionSortOrder = DirectCast(tbl.Rows(i)("SortOrder"), Integer)
					'School
					schoolItem.SchoolID = DirectCast(tbl.Rows(i)("SchoolID"), Integer)
					schoolItem.SchoolCode = DirectCast(tbl.Rows(i)("SchoolCode"), String)
					schoolItem.SchoolName = DirectCast(tbl.Rows(i)("SchoolName"), String)
					schoolItem.SchoolSortOrder = DirectCast(tbl.Rows(i)("SortOrder"), Integer)
					schoolItem.Address1 = DirectCast(tbl.Rows(i)("Address1"), String)
					schoolItem.Address2 = DirectCast(tbl.Rows(i)("Address2"), String)
					schoolItem.City = DirectCast(tbl.Rows(i)("City"), String)
					schoolItem.Region = DirectCast(tbl.Rows(i)("Region"), String)
					schoolItem.PostalCode = DirectCast(tbl.Rows(i)("PostalCode"), String)
					schoolItem.AreaCode1 = DirectCast(tbl.Rows(i)("AreaCode1"), String)
					schoolItem.PhoneNumber1 = DirectCast(tbl.Rows(i)("PhoneNumber1"), String)
					schoolItem.AreaCode2 = DirectCast(tbl.Rows(i)("AreaCode2"), String)
					schoolItem.PhoneNumber2 = DirectCast(tbl.Rows(i)("PhoneNumber2"), String)
					schoolItem.AreaCodeFax = DirectCast(tbl.Rows(i)("AreaCodeFax"), String)
					schoolItem.FaxNumber = DirectCast(tbl.Rows(i)("FaxNumber"), String)

					RegionSchoolList.Add(schoolItem)
				Next
			End If
		End Using
	End Using

	' Provider links are stored with KeyValue set to the school ID, so each school looks itself up
	' by SchoolID.ToString. For example, school 12 with a link record whose Data1 is "345" gets
	' that record's PK, SchoolProviderID 345 and AsLoadedschoolProviderID 345, so
	' SaveSchoolProviderIdLinkRecords sees no change until the user edits it. Schools without a
	' record keep what the RegionSchool constructor gave them, and a non-numeric Data1 makes CInt
	' throw.
	Dim schoolProviderList As Dictionary(Of String, ExtrasDataRecord) = GetExtrasDataRecords(RecType.RECTYPE_SCHOOL_PROVIDER_ID_LINK)
	If schoolProviderList.Count > 0 Then
		For Each schoolProvider As RegionSchool In RegionSchoolList
			If schoolProviderList.ContainsKey(schoolProvider.SchoolID.ToString()) = True Then
				schoolProvider.PK = schoolProviderList(schoolProvider.SchoolID.ToString()).ExtrasDataId_Pk
				schoolProvider.SchoolProviderID = CInt(schoolProviderList(schoolProvider.SchoolID.ToString()).Data1)
				schoolProvider.AsLoadedschoolProviderID = schoolProvider.SchoolProviderID
			End If
		Next
	End If
End Sub

#End Region

#Region " kinderConnect password "

''' <summary>
''' Replaces the shared KinderConnectPassword with a fresh object and fills it only when exactly one
''' company password record exists; with none or several, the object keeps its constructor values.
''' The lone record is looked up under key "-1" because SaveKinderConnectPassword writes the
''' password with KeyValue -1; a single record stored under any other key makes the lookup throw
''' KeyNotFoundException.
''' </summary>
Friend Shared Sub GetKinderConnectPassword()

	KinderConnectPassword = New KinderConnect.Password()

	Dim kinderConnectPasswordDictionary As Dictionary(Of String, ExtrasDataRecord) = GetExtrasDataRecords(RecType.RECTYPE_COMPANY_PASSWORD)

	If kinderConnectPasswordDictionary IsNot Nothing AndAlso kinderConnectPasswordDictionary.Count = 1 Then
		Dim passwordRecord As ExtrasDataRecord = kinderConnectPasswordDictionary("-1")
		KinderConnectPassword.PK = passwordRecord.ExtrasDataId_Pk
		KinderConnectPassword.PasswordValue = passwordRecord.Data1
		KinderConnectPassword.AsLoadedPassword = KinderConnectPassword.PasswordValue
	End If
End Sub
''' <summary>
''' Writes the shared password back only when it differs from AsLoadedPassword; with no change no
''' connection is opened. The action is chosen from PK and the two values: no stored record and a
''' non-empty value inserts, a stored record whose value was cleared deletes, and any other change
''' on a stored record updates Data1.
''' </summary>
Friend Shared Sub SaveKinderConnectPassword()
	Try
		Dim recordChange As Boolean
		If KinderConnectPassword.PasswordValue <> KinderConnectPassword.AsLoadedPassword Then recordChange = True

		If recordChange = True Then

			Using DAL As New SqlDataAccessLayer
				DAL.CreateConnection(DatabaseHelper.GetConnectionString())
				'Add password
				If KinderConnectPassword.PK = -1 AndAlso KinderConnectPassword.PasswordValue <> String.Empty Then
					DAL.Query = "G_ExtrasData_InsertRecord"
					DAL.AddParameter("@ExtraID", EXTRA_ID)
					DAL.AddParameter("@RecordType", RecType.RECTYPE_COMPANY_PASSWORD)
					DAL.AddParameter("@SchoolID", -1) 'Not applicable
					DAL.AddParameter("@KeyValue", -1) 'Not applicable
					DAL.AddParameter("@Data1", KinderConnectPassword.PasswordValue)
					DAL.ExecuteNonQuery()
					'Delete password
				ElseIf KinderConnectPassword.PK <> -1 AndAlso KinderConnectPassword.PasswordValue = String.Empty AndAlso KinderConnectPassword.AsLoadedPassword <> String.Empty Then
					DAL.Query = "G_ExtrasData_DeleteRecord"
					DAL.AddParameter("@ExtraDataID", KinderConnectPassword.PK)
					DAL.ExecuteNonQuery()
					'Update password
				ElseIf KinderConnectPassword.PK <> -1 AndAlso KinderConnectPassword.PasswordValue <> KinderConnectPassword.AsLoadedPassword Then
					DAL.Query = "G_ExtrasData_UpdateRecord"
					DAL.AddParameter("@ExtraDataID", KinderConnectPassword.PK)
					DAL.AddParameter("@ExtraID", EXTRA_ID)
					DAL.AddParameter("@RecordType", RecType.RECTYPE_COMPANY_PASSWORD)
					DAL.AddParameter("@SchoolID", -1) 'Not applicable
					DAL.AddParameter("@KeyValue", -1) 'Not applicable
					DAL.AddParameter("@Data1", KinderConnectPassword.PasswordValue)
					DAL.ExecuteNonQuery()
				End If
			End Using

		End If

	Catch ex As Exception
		' Errors are shown to the user and not rethrown, so the caller continues as if the call
		' returned normally.
		MessageBox.Show("SaveKinderConnectPassword: " & ex.Message, "Unexpected Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
	End Try
End Sub
#End Region

#Region "user defined fields "

''' <summary>
''' Returns the user defined fields in the order the procedure gives them, optionally preceded by a
''' blank entry. The blank entry's Id of -1 is the value SaveAgencyUserDefinedLinkRecords treats as
''' no field chosen, so picking it for an agency with a saved link deletes that link, and for an
''' agency without one adds nothing.
''' </summary>
Friend Shared Function GetUserDefinedFields(ByVal addBlank As Boolean) As BindingList(Of UserDefinedField)

	Dim userDefinedFieldList As New BindingList(Of UserDefinedField)

	Dim fieldItem As UserDefinedField
	'Add blank line
	If addBlank = True Then
		fieldItem = New UserDefinedField()
		With fieldItem
			.UserDefinedFieldId = -1
			.UserDefinedDescription = String.Empty
			.UserDefinedSortOrder = -1
			.UserDefinedToolTip = "Choosing the empty setting will clear the (child user defined field) for the selected Agency.  The Agency will NOT be processed until a user defined field is selected."
			.UserDefinedActive = True
		End With
		userDefinedFieldList.Add(fieldItem)
	End If

	Using DAL As New SqlDataAccessLayer
		DAL.CreateConnection(DatabaseHelper.GetConnectionString())
		DAL.Query = "G_UserDefinedField_GetInfoForKinderConnect"

		Using tbl As DataTable = DAL.ExecuteDataTable
			If tbl IsNot Nothing Then
				For i As Integer = 0 To tbl.Rows.Count - 1
					fieldItem = New UserDefinedField()
					With fieldItem
						.UserDefinedFieldId = DirectCast(tbl.Rows(i)("UserDefinedFieldID"), Integer)
						.UserDefinedDescription = DirectCast(tbl.Rows(i)("Description"), String)
						.UserDefinedSortOrder = DirectCast(tbl.Rows(i)("SortOrder"), Integer)
						.UserDefinedToolTip = DirectCast(tbl.Rows(i)("ToolTip"), String)
						' Active goes through CBool rather than DirectCast, so any value CBool can
						' convert, such as a numeric flag, is accepted here.
						.UserDefinedActive = CBool(tbl.Rows(i)("Active"))
					End With
					userDefinedFieldList.Add(fieldItem)
				Next
			End If
		End Using
	End Using

	Return userDefinedFieldList

End Function

#End Region

#Region "extrasData"

''' <summary>
''' Fetches every extras data row for EXTRA_ID and keeps only those whose RecordType equals the
''' filter, so each call reads the whole set for EXTRA_ID whatever type is asked for. The result is
''' never Nothing: with no matches it is an empty dictionary.
''' </summary>
Friend Shared Function GetExtrasDataRecords(ByVal recordTypeFilter As RecType) As Dictionary(Of String, ExtrasDataRecord)

	Dim extrasDataList As New Dictionary(Of String, ExtrasDataRecord)()

	Using DAL As New SqlDataAccessLayer
		DAL.CreateConnection(DatabaseHelper.GetConnectionString())
		DAL.Query = "G_ExtrasData_GetInfoByExtraId"
		DAL.AddParameter("@ExtraID", EXTRA_ID)
		Using tbl As DataTable = DAL.ExecuteDataTable
			If tbl IsNot Nothing Then
				For i As Integer = 0 To tbl.Rows.Count - 1
				' RecordType is compared after ToString and CInt, so a DBNull or non-numeric value
				' throws here and aborts the whole read.
				If CInt(tbl.Rows(i)("RecordType").ToString) = recordTypeFilter Then
					Dim extrasDataRecord As New ExtrasDataRecord()
					extrasDataRecord.ExtrasDataId_Pk = CInt(tbl.Rows(i)("ExtraDataID").ToString)
					' CByte needs ExtraID and RecordType in the range 0 to 255; larger values
					' throw OverflowException.
					extrasDataRecord.ExtraID = CByte(tbl.Rows(i)("ExtraID").ToString)
					extrasDataRecord.RecordType = CByte(tbl.Rows(i)("RecordType").ToString)
					extrasDataRecord.SchoolId = CInt(tbl.Rows(i)("SchoolID").ToString)
					' DBNull.ToString gives an empty string, so null KeyValue, Data1 and Data2
					' come back as empty strings rather than failing; Data1 and Data2 are also
					' trimmed of surrounding spaces.
					extrasDataRecord.KeyValue = tbl.Rows(i)("KeyValue").ToString
					extrasDataRecord.Data1 = tbl.Rows(i)("Data1").ToString.Trim
					extrasDataRecord.Data2 = tbl.Rows(i)("Data2").ToString.Trim
					' Records are keyed by KeyValue, so two rows of the same type with the same
					' KeyValue make Add throw ArgumentException. The save methods derive KeyValue
					' from IDs, such as the school ID for provider links, which keeps keys
					' distinct as long as those IDs are distinct.
					extrasDataList.Add(extrasDataRecord.KeyValue, extrasDataRecord)
				End If
				Next
			End If
		End Using
	End Using

	Return extrasDataList

End Function

''' <summary>
''' Saves each agency's chosen user defined field as an extras data link with KeyValue the agency
''' ID, Data1 the field ID and Data2 the agency name. A first pass stops at the first agency whose
''' field or name differs from its loaded value; if none differ, no connection is opened. Otherwise
''' all writes run in one transaction, committed only after every agency has been handled.
''' </summary>
Friend Shared Sub SaveAgencyUserDefinedLinkRecords(agencyList As BindingList(Of KinderConnectAgency))

	Try

		Dim recordChange As Boolean = False
		For Each agencyUserDefinedField As KinderConnectAgency In agencyList
			If agencyUserDefinedField.UserDefinedFieldId <> agencyUserDefinedField.AsLoadedUserDefinedFieldId OrElse agencyUserDefinedField.AgencyName <> agencyUserDefinedField.AsLoadedAgencyName Then
				recordChange = True
				Exit For
			End If
		Next

		If recordChange = True Then

			Using DAL As New SqlDataAccessLayer
				DAL.CreateConnection(DatabaseHelper.GetConnectionString())
				DAL.BeginTransaction()

				For Each agencyUserDefinedField As KinderConnectAgency In agencyList
					' Agencies whose name contains "<Missing>" are never written, whatever their
					' field or PK.
					If agencyUserDefinedField.AgencyName.Contains("<Missing>") = False Then
						'Add
						If agencyUserDefinedField.PK = -1 AndAlso agencyUserDefinedField.UserDefinedFieldId <> -1 Then
							DAL.Query = "G_ExtrasData_InsertRecord"
							DAL.AddParameter("@ExtraID", EXTRA_ID)
							DAL.AddParameter("@RecordType", RecType.RECTYPE_AGENCY_USER_DEFINED_LINK)
							DAL.AddParameter("@SchoolID", -1) 'Not applicable
							DAL.AddParameter("@KeyValue", agencyUserDefinedField.AgencyId.ToString)
							DAL.AddParameter("@Data1", agencyUserDefinedField.UserDefinedFieldId.ToString)
							DAL.AddParameter("@Data2", agencyUserDefinedField.AgencyName)
							DAL.ExecuteNonQuery()
							'Delete 
						ElseIf agencyUserDefinedField.PK <> -1 AndAlso agencyUserDefinedField.UserDefinedFieldId = -1 AndAlso agencyUserDefinedField.AsLoadedUserDefinedFieldId <> -1 Then
							DAL.Query = "G_ExtrasData_DeleteRecord"
							DAL.AddParameter("@ExtraDataID", agencyUserDefinedField.PK)
							DAL.ExecuteNonQuery()
						ElseIf agencyUserDefinedField.PK <> -1 Then
							If agencyUserDefinedField.UserDefinedFieldId <> agencyUserDefinedField.AsLoadedUserDefinedFieldId OrElse agencyUserDefinedField.AgencyName <> agencyUserDefinedField.AsLoadedAgencyName Then
								'Update
								DAL.Query = "G_ExtrasData_UpdateRecord"
								DAL.AddParameter("@ExtraDataID", agencyUserDefinedField.PK)
								DAL.AddParameter("@ExtraID", EXTRA_ID)
								DAL.AddParameter("@RecordType", RecType.RECTYPE_AGENCY_USER_DEFINED_LINK)
								DAL.AddParameter("@SchoolID", -1) 'Not applicable
								DAL.AddParameter("@KeyValue", agencyUserDefinedField.AgencyId.ToString)
								DAL.AddParameter("@Data1", agencyUserDefinedField.UserDefinedFieldId.ToString)
								DAL.AddParameter("@Data2", agencyUserDefinedField.AgencyName)
								DAL.ExecuteNonQuery()
							End If
						End If
					End If
				Next
				DAL.CommitTransaction()
			End Using

		End If

	Catch ex As Exception
		' An exception before CommitTransaction skips the commit and ends here, shown to the user
		' and not rethrown.
		MessageBox.Show("SaveAgencyUserDefinedLinkRecords: " & ex.Message, "Unexpected Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
	End Try

End Sub

''' <summary>
''' Saves each school's provider ID as an extras data link keyed by the school ID, which is the key
''' GetRegionsAndSchools looks up when loading. A provider ID of 0 means none here, unlike the -1
''' used for agency fields. As with the agency links, a first pass checks for any changed provider
''' ID, and all writes share one transaction.
''' </summary>
Friend Shared Sub SaveSchoolProviderIdLinkRecords(regionSchoolList As BindingList(Of RegionSchool))
	Try

		Dim recordChange As Boolean = False
		For Each schoolItem As RegionSchool In regionSchoolList
			If schoolItem.SchoolProviderID <> schoolItem.AsLoadedschoolProviderID Then
				recordChange = True
				Exit For
			End If
		Next

		If recordChange = True Then

			Using DAL As New SqlDataAccessLayer
				DAL.CreateConnection(DatabaseHelper.GetConnectionString())
				DAL.BeginTransaction()

				For Each schoolProvider As RegionSchool In regionSchoolList
					'Add
					If schoolProvider.PK = -1 AndAlso schoolProvider.SchoolProviderID <> 0 Then
						DAL.Query = "G_ExtrasData_InsertRecord"
						DAL.AddParameter("@ExtraID", EXTRA_ID)
						DAL.AddParameter("@RecordType", RecType.RECTYPE_SCHOOL_PROVIDER_ID_LINK)
						DAL.AddParameter("@SchoolID", schoolProvider.SchoolID)
						DAL.AddParameter("@KeyValue", schoolProvider.SchoolID)
						DAL.AddParameter("@Data1", schoolProvider.SchoolProviderID)
						DAL.ExecuteNonQuery()
						'Delete
					ElseIf schoolProvider.PK <> -1 AndAlso schoolProvider.SchoolProviderID = 0 AndAlso schoolProvider.AsLoadedschoolProviderID <> 0 Then
						DAL.Query = "G_ExtrasData_DeleteRecord"
						DAL.AddParameter("@ExtraDataID", schoolProvider.PK)
						DAL.ExecuteNonQuery()
					ElseIf schoolProvider.PK <> -1 AndAlso schoolProvider.SchoolProviderID <> schoolProvider.AsLoadedschoolProviderID Then
						DAL.Query = "G_ExtrasData_UpdateRecord"
						DAL.AddParameter("@ExtraDataID", schoolProvider.PK)
						DAL.AddParameter("@ExtraID", EXTRA_ID)
						DAL.AddParameter("@RecordType", RecType.RECTYPE_SCHOOL_PROVIDER_ID_LINK)
						DAL.AddParameter("@SchoolID", schoolProvider.SchoolID)
						DAL.AddParameter("@KeyValue", schoolProvider.SchoolID)
						DAL.AddParameter("@Data1", schoolProvider.SchoolProviderID)
						DAL.ExecuteNonQuery()
					End If
				Next
				DAL.CommitTransaction()
			End Using

		End If

	Catch ex As Exception
		MessageBox.Show("SaveSchoolProviderIdLinkRecords: " & ex.Message, "Unexpected Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
	End Try
End Sub

''' <summary>
''' Saves the confirmed child IDs for one school and agency by deleting that pair's placeholder
''' records and inserting one for each confirmed child, then writes each changed KinderConnect child
''' ID into user defined data under agencyUdfID. Existing records are read before the transaction
''' starts, but all deletes, inserts and updates share one transaction, so a failure anywhere means
''' CommitTransaction is never reached.
''' </summary>
Friend Shared Sub SaveChildIdIsConfirmedRecords(schoolID As Integer, agencyID As Integer, agencyUdfID As Integer, childRecords As BindingList(Of KcPcChild))

	Try

		'get all extra data records for child IDs for this school and agency
		Dim itemsToRemove As Dictionary(Of String, ExtrasDataRecord) = GetExtrasDataRecords(RecType.RECTYPE_KC_CHILD_ID_CONFIRMED)

		Using DAL As New SqlDataAccessLayer
			DAL.CreateConnection(DatabaseHelper.GetConnectionString())
			DAL.BeginTransaction()

			'first remove all exisitng confirmed placeholder child Ids for this agency and school
			If itemsToRemove IsNot Nothing Then
				For Each key As String In itemsToRemove.Keys
					' A record belongs to this pair when its SchoolId matches and its Data1, which
					' holds the agency ID, parses to agencyID; a non-numeric Data1 makes CInt
					' throw and aborts the save.
					If itemsToRemove(key).SchoolId = schoolID AndAlso CInt(itemsToRemove(key).Data1) = agencyID Then
						DAL.Query = "G_ExtrasData_DeleteRecord"
						DAL.AddParameter("@ExtraDataID", itemsToRemove(key).ExtrasDataId_Pk)
						DAL.ExecuteNonQuery()
					End If
				Next
			End If

			'Add a new place holder record for every confirmed child id
			If childRecords IsNot Nothing Then
				For Each child As KcPcChild In childRecords
					' Only children with IsConfirmed set get a placeholder, so unconfirming a
					' child removes its record through the delete pass above.
					If child.IsConfirmed = True Then
						DAL.Query = "G_ExtrasData_InsertRecord"
						DAL.AddParameter("@ExtraID", EXTRA_ID)
						DAL.AddParameter("@RecordType", RecType.RECTYPE_KC_CHILD_ID_CONFIRMED)
						DAL.AddParameter("@SchoolID", schoolID)
						' The key joins person, agency and school IDs with "_". For example,
						' person 15, agency 2 and school 7 give "15_2_7".
						DAL.AddParameter("@KeyValue", child.PcPersonId.ToString + "_" + agencyID.ToString + "_" + schoolID.ToString)
						DAL.AddParameter("@Data1", agencyID.ToString())
						DAL.ExecuteNonQuery()
					End If
				Next
			End If

			'Next, update the user defined data records in case the person Id has changed
			For Each child As KcPcChild In childRecords
				' Only children whose child ID is or was positive, and whose ID changed since
				' GetChildren loaded it, are written. For example, loaded ID 100 with user defined
				' data record 55, changed to 0, deletes record 55; changed to 120, it updates
				' record 55 from 100 to 120.
				If child.PcKcChildId > 0 OrElse child.AsLoadedPcKcChildId > 0 Then
					If child.PcKcChildId <> child.AsLoadedPcKcChildId Then
						'Insert - this should never happen but watch out for it
						If child.PK_PcKcChildIdUDF = -1 AndAlso child.PcKcChildId > 0 Then
							DAL.Query = "G_UserDefinedData_Insert"
							DAL.AddParameter("@UserDefinedFieldId", agencyUdfID) 'variable
							DAL.AddParameter("@TargetId", child.PcPersonId)
							DAL.AddParameter("@DecValue", child.PcKcChildId) 'the variable at play here
							DAL.ExecuteNonQuery()

							'Delete - the user wants to remove a KcChildID field
						ElseIf child.PK_PcKcChildIdUDF <> -1 AndAlso child.PcKcChildId = 0 Then
							DAL.Query = "G_UserDefinedData_Delete"
							DAL.AddParameter("@UserDefinedDataID", child.PK_PcKcChildIdUDF)
							DAL.ExecuteNonQuery()

							'Update
						ElseIf child.PK_PcKcChildIdUDF <> -1 AndAlso child.PcKcChildId <> 0 Then
							DAL.Query = "G_UserDefinedData_Update"
							DAL.AddParameter("@UserDefinedDataId", child.PK_PcKcChildIdUDF)
							DAL.AddParameter("@UserDefinedFieldId", agencyUdfID) 'variable
							DAL.AddParameter("@TargetId", child.PcPersonId)
							DAL.AddParameter("@DecValue", child.PcKcChildId) 'variable
							DAL.AddParameter("@originalUserDefinedFieldId", agencyUdfID) 'variable
							DAL.AddParameter("@originalTargetId", child.PcPersonId)
							DAL.AddParameter("@originalDecValue", child.AsLoadedPcKcChildId) 'variable
							'In case the record does not exist for whatever reason, force save error
							If DAL.ExecuteNonQuery() = 0 Then Throw New ApplicationException("Records affected equals zero.  Update of user defined data record failed.")

						End If
					End If
				End If
			Next

			DAL.CommitTransaction()

		End Using

	Catch ex As Exception
		MessageBox.Show("SaveChildIdIsConfirmedRecords: " & ex.Message, "Unexpected Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
	End Try

End Sub

''' <summary>
''' Replaces the agency links of one school: the PKs of its existing agency school link records are
''' collected first, then in one transaction each is deleted and one record is inserted per ID in
''' agencyIDs. For example, school 7 with agencyIDs 2 and 5 ends with records keyed "7_2" and "7_5"
''' whose Data1 is "2" and "5"; an empty list leaves the school with no links. agencyIDs must hold
''' each ID once, since a repeated ID gives a repeated KeyValue and GetExtrasDataRecords throws on
''' duplicates.
''' </summary>
Friend Shared Sub SaveAgencySchoolLinkRecords(ByVal schoolID As Integer, ByVal agencyIDs As List(Of Integer))
	Try
		'get all agency school link records
		Dim itemsToRemove As Dictionary(Of String, ExtrasDataRecord) = GetExtrasDataRecords(RecType.RECTYPE_AGENCY_SCHOOL_LINK)

		Dim itemsDeletedPK As New List(Of Integer)

		'collect the existing link records for this school
		If itemsToRemove IsNot Nothing Then
			For Each key As String In itemsToRemove.Keys
				' Records are matched on the SchoolId column alone, not on the KeyValue prefix.
				If itemsToRemove(key).SchoolId = schoolID Then
					itemsDeletedPK.Add(itemsToRemove(key).ExtrasDataId_Pk)
				End If
			Next
		End If

		Using DAL As New SqlDataAccessLayer
			DAL.CreateConnection(DatabaseHelper.GetConnectionString())
			DAL.BeginTransaction()

			'delete the existing link records for this school
			For Each deleteID As Integer In itemsDeletedPK
				DAL.Query = "G_ExtrasData_DeleteRecord"
				DAL.AddParameter("@ExtraDataID", deleteID)
				DAL.ExecuteNonQuery()
			Next

			'add place holder records for each selected agency
			For Each id As Integer In agencyIDs
				DAL.Query = "G_ExtrasData_InsertRecord"
				DAL.AddParameter("@ExtraID", EXTRA_ID)
				DAL.AddParameter("@RecordType", RecType.RECTYPE_AGENCY_SCHOOL_LINK)
				DAL.AddParameter("@SchoolID", schoolID)
				'KeyValue: School ID + "_" + Agency ID
				DAL.AddParameter("@KeyValue", schoolID.ToString + "_" + id.ToString)
				DAL.AddParameter("@Data1", id.ToString)
				DAL.ExecuteNonQuery()
			Next

			DAL.CommitTransaction()

		End Using
	Catch ex As Exception
		MessageBox.Show("AgencySchoolLinkRecords: " & ex.Message, "Unexpected Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
	End Try
End Sub

''' <summary>
''' Updates the caller's record when it has a positive PK and inserts it otherwise, taking record
''' type, KeyValue and Data1 from urlRecord but the school from schoolID. Unlike the other save
''' methods there is no change check, transaction or Try block, so every call writes and any
''' exception reaches the caller.
''' </summary>
Friend Shared Sub SaveKinderConnectUrl(urlRecord As ExtrasDataRecord, schoolID As Integer)
	If urlRecord.ExtrasDataId_Pk > 0 Then
		'Update
		Using DAL As New SqlDataAccessLayer
			DAL.CreateConnection(DatabaseHelper.GetConnectionString())
			DAL.Query = "G_ExtrasData_UpdateRecord"
			DAL.AddParameter("@ExtraDataID", urlRecord.ExtrasDataId_Pk)
			DAL.AddParameter("@ExtraID", EXTRA_ID)
			DAL.AddParameter("@RecordType", urlRecord.RecordType)
			DAL.AddParameter("@SchoolID", schoolID)
			DAL.AddParameter("@KeyValue", urlRecord.KeyValue)
			DAL.AddParameter("@Data1", urlRecord.Data1)
			DAL.ExecuteNonQuery()
		End Using
	Else
		'Add
		Using DAL As New SqlDataAccessLayer
			DAL.CreateConnection(DatabaseHelper.GetConnectionString())
			DAL.Query = "G_ExtrasData_InsertRecord"
			DAL.AddParameter("@ExtraID", EXTRA_ID)
			DAL.AddParameter("@RecordType", urlRecord.RecordType)
			DAL.AddParameter("@SchoolID", schoolID)
			DAL.AddParameter("@KeyValue", urlRecord.KeyValue)
			DAL.AddParameter("@Data1", urlRecord.Data1)
			DAL.ExecuteNonQuery()
		End Using
	End If
End Sub

#End Region

#Region "confirm child ids"

''' <summary>
''' Loads one KcPcChild per row returned for the school and agencyUdfId. PcKcChildId starts equal to
''' AsLoadedPcKcChildId, so SaveChildIdIsConfirmedRecords writes nothing for a child until its ID is
''' edited. CInt, CStr and CDate throw on DBNull, so every column must hold a value;
''' SaveChildIdIsConfirmedRecords inserts user defined data only when ChildUDFDataPk was -1.
''' </summary>
Friend Shared Function GetChildren(ByVal schoolId As Integer, ByVal agencyUdfId As Integer) As BindingList(Of KcPcChild)

	Dim childList As New BindingList(Of KcPcChild)

	Using DAL As New SqlDataAccessLayer
		DAL.CreateConnection(DatabaseHelper.GetConnectionString())
		DAL.Query = "KinderConnect_GetChildrenAndIDs"
		DAL.AddParameter("@SchoolID", schoolId)
		DAL.AddParameter("@AgencyUdfId", agencyUdfId)


		Using tbl As DataTable = DAL.ExecuteDataTable
			If tbl IsNot Nothing Then
				Dim pcKcChild As KcPcChild
				For i As Integer = 0 To tbl.Rows.Count - 1

					pcKcChild = New KcPcChild()
					pcKcChild.PcPersonId = CInt(tbl.Rows(i)("PcPersonID"))
					pcKcChild.PcFirst = CStr(tbl.Rows(i)("FirstName"))
					pcKcChild.PcMiddle = CStr(tbl.Rows(i)("Middle"))
					pcKcChild.PcLast = CStr(tbl.Rows(i)("LastName"))
					pcKcChild.PcDob = CDate(tbl.Rows(i)("DOB"))
					pcKcChild.PK_PcKcChildIdUDF = CInt(tbl.Rows(i)("ChildUDFDataPk"))
					pcKcChild.AsLoadedPcKcChildId = CInt(tbl.Rows(i)("KcChildID"))
					pcKcChild.PcKcChildId = pcKcChild.AsLoadedPcKcChildId

					childList.Add(pcKcChild)
				Next
			End If
		End Using
	End Using

	Return childList

End Function

''' <summary>
''' Returns the field's Description, or an empty string when the read gives no table or anything
''' other than exactly one row.
''' </summary>
Friend Shared Function GetUdfNameForAgency(ByVal userDefinedFieldId As Integer) As String

	Dim udfName As String = String.Empty

	Using DAL As New SqlDataAccessLayer
		DAL.CreateConnection(DatabaseHelper.GetConnectionString())
		DAL.Query = "G_UserDefinedField_Read"
		DAL.AddParameter("@UserDefinedFieldID", userDefinedFieldId)

		Using tbl As DataTable = DAL.ExecuteDataTable
			If tbl IsNot Nothing AndAlso tbl.Rows.Count = 1 Then
				udfName = CStr(tbl.Rows(0)("Description"))
			End If
		End Using
	End Using

	Return udfName

End Function

#End Region

#Region "Write To Event Log"

''' <summary>
''' Writes one event log row stamped with the local time from Date.Now and the name from
''' GetComputerName. Exceptions are not caught here and reach the caller.
''' </summary>
Friend Shared Sub WriteEventLog(ByVal schoolId As Integer, eventMessage As String)

	Using DAL As New SqlDataAccessLayer
		DAL.CreateConnection(DatabaseHelper.GetConnectionString())
		DAL.Query = "G_EventLog_Insert"
		DAL.AddParameter("@Severity", ZalnevelLookupTable.EventLogSeverity.Escalating_Errors)
		DAL.AddParameter("@EventType", ZalnevelLookupTable.EventLogType.None)
		DAL.AddParameter("@Component", ZalnevelLookupTable.ApplicationComponent.Kinder_Connect)
		DAL.AddParameter("@EventDate", Date.Now)
		' ZalnevelUserInfoInstance must be set before logging. Every entry is written with the
		' same severity, type and component.
		DAL.AddParameter("@ZalnevelUserID", ZalnevelUserInfoInstance.UserId)
		DAL.AddParameter("@Computer", GetComputerName())
		DAL.AddParameter("@EventMessage", eventMessage)
		DAL.AddParameter("@SchoolID", schoolId)
		DAL.ExecuteNonQuery()
	End Using
End Sub

#End Region

#Region "collect attendance payload data"
''' <summary>
''' Builds the upload payload for one school from the time card rows between startDate and endDate,
''' turning each row into zero, one or two attendance items depending on which of its punch dates
''' fall in range. It returns Nothing when no rows come back, and throws, uncaught here, on a child
''' ID of 0. On return recordCount is the row count plus one for each row split across two days.
''' </summary>
Friend Shared Function GetAttendanceDataForSchool(ByVal schoolId As Integer, providerId As Integer, agencyId As Integer, udfFieldId As Integer, startDate As DateTime, endDate As DateTime, ByRef personCount As Integer, ByRef recordCount As Integer, ByVal password As String) As UploadAttendancePayload

	Dim payload As UploadAttendancePayload = Nothing

	' The ByRef counts are reset first so they read 0 when no payload is built.
	personCount = 0
	recordCount = 0

	Using DAL As New SqlDataAccessLayer
		DAL.CreateConnection(DatabaseHelper.GetConnectionString())
		DAL.Query = "AR_TimeCard_GetInfoForKinderConnectPost"
		DAL.AddParameter("@SchoolID", schoolId)
		DAL.AddParameter("@UdfFieldId", udfFieldId)
		DAL.AddParameter("@StartDate", startDate)
		DAL.AddParameter("@EndDate", endDate)

		Using tbl As DataTable = DAL.ExecuteDataTable
			If tbl IsNot Nothing Then

				'Set record count
				recordCount = tbl.Rows.Count

				' With zero rows this is -1 and no payload object is created, so callers must
				' check the result for Nothing.
				Dim lastRecordIndex As Integer = recordCount - 1
				Dim ChildId As Integer
				Dim mostRecentChildId As Integer = -1

				If lastRecordIndex > -1 Then

					'Populate payload
					payload = New UploadAttendancePayload()

					With payload
						.AgencyID = agencyId
						.ProviderID = providerId
						.Password = password
						.AttendanceList = New List(Of UploadAttendancePayloadItem)()
					End With

					Dim punchInDate As Date
					Dim punchInMinutes As Integer
					Dim punchOutDate As Date
					Dim punchOutMinutes As Integer

					For i As Integer = 0 To lastRecordIndex
						' KAChildId is read with CInt, so DBNull throws; a value of 0 aborts the
						' whole payload rather than skipping the row.
						ChildId = CInt(tbl.Rows(i)("KAChildId"))

						If ChildId = 0 Then
							Throw New Exception(
								$"You have a KinderConnect Child ID that is set to 0.  This is not allowed.{Environment.NewLine}{Environment.NewLine}You can determined the child with the incorrect KinderConnect Child ID by running a Child User Defined Report.  You should then delete the User Defined Value for any children with a value of 0.")

						End If

						punchInDate = CDate(tbl.Rows(i)("PunchInDate"))
						punchInMinutes = CInt(tbl.Rows(i)("PunchInMinute"))
						punchOutDate = CDate(tbl.Rows(i)("PunchOutDate"))
						punchOutMinutes = CInt(tbl.Rows(i)("PunchOutMinute"))

						'If punch in and out dates are equal to each other and they are in range
						If DateInRange(punchInDate, startDate, endDate) AndAlso punchInDate = punchOutDate Then
							Dim punchInTimeSpan As TimeSpan = TimeSpan.FromMinutes(punchInMinutes)
							Dim punchOutTimeSpan As TimeSpan = TimeSpan.FromMinutes(punchOutMinutes)

							Dim punchInTime As String = $"{punchInTimeSpan.Hours}:{punchInTimeSpan.Minutes}:00"
							Dim punchOutTime As String = $"{punchOutTimeSpan.Hours}:{punchOutTimeSpan.Minutes}:00"

							Dim payloadRecord As New UploadAttendancePayloadItem()
							payloadRecord.ChildID = ChildId
							payloadRecord.AttendanceType = Constants.AttendanceType.TimeInOut
							payloadRecord.AttendanceDate = punchInDate.ToString("yyyy-MM-dd")
							payloadRecord.TimeIn = punchInTime
							payloadRecord.TimeOut = punchOutTime
							payloadRecord.ModifyCount = CInt(tbl.Rows(i)("ModifiedCount")) 'Note: this value is available when we get attendance from KC. At that time we will compare the ModifyCount from KC to this ModifyCount from PC
							payloadRecord.Note = ""

							payload.AttendanceList.Add(payloadRecord)

							'If punch In and out dates are not equal but they are both in range
						ElseIf DateInRange(punchInDate, startDate, endDate) AndAlso DateInRange(punchOutDate, startDate, endDate) Then
							Dim punchInTimeSpan As TimeSpan = TimeSpan.FromMinutes(punchInMinutes)
							Dim punchOutTimeSpan As TimeSpan = TimeSpan.FromMinutes(punchOutMinutes)

							Dim punchInTime As String = $"{punchInTimeSpan.Hours}:{punchInTimeSpan.Minutes}:00"
							Dim punchOutTime As String = $"{punchOutTimeSpan.Hours}:{punchOutTimeSpan.Minutes}:00"

							Dim payloadRecord As New UploadAttendancePayloadItem()
							payloadRecord.ChildID = ChildId
							payloadRecord.AttendanceType = Constants.AttendanceType.TimeInOut
							payloadRecord.AttendanceDate = punchInDate.ToString("yyyy-MM-dd")
							payloadRecord.TimeIn = punchInTime
							payloadRecord.TimeOut = "23:59:00"
							payloadRecord.ModifyCount = CInt(tbl.Rows(i)("ModifiedCount")) 'Note: this value is available when we get attendance from KC. At that time we will compare the ModifyCount from KC to this ModifyCount from PC
							payloadRecord.Note = ""

							payload.AttendanceList.Add(payloadRecord)

							'Add a second record
							Dim payloadRecordTwo As New UploadAttendancePayloadItem()
							payloadRecordTwo.ChildID = ChildId
							payloadRecordTwo.AttendanceType = Constants.AttendanceType.TimeInOut
							payloadRecordTwo.AttendanceDate = punchOutDate.ToString("yyyy-MM-dd")
							payloadRecordTwo.TimeIn = "00:00:00"
							payloadRecordTwo.TimeOut = punchOutTime
							payloadRecordTwo.ModifyCount = CInt(tbl.Rows(i)("ModifiedCount")) 'Note: this value is available when we get attendance from KC. At that time we will compare the ModifyCount from KC to this ModifyCount from PC
							payloadRecordTwo.Note = ""

							payload.AttendanceList.Add(payloadRecordTwo)

							'Increment record count because we have a two day record.
							recordCount += 1

							'punch in in range punch out not in range
						ElseIf DateInRange(punchInDate, startDate, endDate) AndAlso Not DateInRange(punchOutDate, startDate, endDate) Then
							Dim punchInTimeSpan As TimeSpan = TimeSpan.FromMinutes(punchInMinutes)
							Dim punchInTime As String = $"{punchInTimeSpan.Hours}:{punchInTimeSpan.Minutes}:00"

							Dim payloadRecord As New UploadAttendancePayloadItem()
							payloadRecord.ChildID = ChildId
							payloadRecord.AttendanceType = Constants.AttendanceType.TimeInOut
							payloadRecord.AttendanceDate = punchInDate.ToString("yyyy-MM-dd")
							payloadRecord.TimeIn = punchInTime
							payloadRecord.TimeOut = "23:59:00"
							payloadRecord.ModifyCount = CInt(tbl.Rows(i)("ModifiedCount")) 'Note: this value is available when we get attendance from KC. At that time we will compare the ModifyCount from KC to this ModifyCount from PC
							payloadRecord.Note = ""

							payload.AttendanceList.Add(payloadRecord)

							'punch in not in range punch out in range
						ElseIf Not DateInRange(punchInDate, startDate, endDate) AndAlso DateInRange(punchOutDate, startDate, endDate) Then
							Dim punchOutTimeSpan As TimeSpan = TimeSpan.FromMinutes(punchOutMinutes)
							Dim punchOutTime As String = $"{punchOutTimeSpan.Hours}:{punchOutTimeSpan.Minutes}:00"

							Dim payloadRecord As New UploadAttendancePayloadItem()
							payloadRecord.ChildID = ChildId
							payloadRecord.AttendanceType = Constants.AttendanceType.TimeInOut
							payloadRecord.AttendanceDate = punchOutDate.ToString("yyyy-MM-dd")
							payloadRecord.TimeIn = "00:00:00"
							payloadRecord.TimeOut = punchOutTime
							payloadRecord.ModifyCount = CInt(tbl.Rows(i)("ModifiedCount")) 'Note: this value is available when we get attendance from KC. At that time we will compare the ModifyCount from KC to this ModifyCount from PC
							payloadRecord.Note = ""

							payload.AttendanceList.Add(payloadRecord)
						End If

						'Increment person count but only once for each child
						If ChildId <> mostRecentChildId Then
							personCount += 1
						End If

						mostRecentChildId = ChildId

					Next

				End If
			End If
		End Using
	End Using

	Return payload
End Function

''' <summary>
''' Both bounds are inclusive, and the full Date values are compared, including any time part.
''' For example, a punch on the end date at 00:00 is in range, but the same date with a later
''' time is not if endDate has no time part.
''' </summary>
Private Shared Function DateInRange(targetDate As Date, startDate As Date, enddate As Date) As Boolean
	If targetDate >= startDate AndAlso targetDate <= enddate Then
		Return True
	Else
		Return False
	End If

End Function

#End Region
End Class
