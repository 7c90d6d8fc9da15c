Imports System.Data.SqlClient
Imports Xunit

''' <summary>The data layer's rules that every save rests on.</summary>
Public Class DataLayerTests
    <Fact> Public Sub SqlErrorLeavesAsDataAccessLayerException()
        Stubs.FreshDatabase()
        Using dal As New SqlDataAccessLayer
            dal.CreateConnection(Stubs.ConnectionString)
            dal.Query = "G_NoSuchProcedure"
            Dim ex = Assert.Throws(Of DataAccessLayerException)(Sub() dal.ExecuteNonQuery())
            Assert.Equal(2812, DirectCast(ex.InnerException, SqlException).Number)
        End Using
    End Sub

    <Fact> Public Sub LinkAndConfirmedKeysKeepTheirIdsApart()
        Stubs.FreshDatabase()
        ' The pairs 1/23 and 12/3 would both read 123 if their ids were simply joined, so a count
        ' of two shows each pair keeps its own key.
        StoredProcedures.SaveAgencySchoolLinkRecords(1, New List(Of Integer) From {23})
        StoredProcedures.SaveAgencySchoolLinkRecords(12, New List(Of Integer) From {3})
        Assert.Equal(2, StoredProcedures.GetExtrasDataRecords(RecType.RECTYPE_AGENCY_SCHOOL_LINK).Count)
        ' Person 1001 with agency 1 and person 100 with agency 11 clash the same way, as 10011, so
        ' the second save must add a record rather than replace the first.
        For Each confirmed In {(Person:=1001, Agency:=1), (Person:=100, Agency:=11)}
            StoredProcedures.SaveChildIdIsConfirmedRecords(10, confirmed.Agency, 101, New ComponentModel.BindingList(Of KcPcChild) From {
                New KcPcChild With {.PcPersonId = confirmed.Person, .IsConfirmed = True}})
        Next
        Assert.Equal(2, StoredProcedures.GetExtrasDataRecords(RecType.RECTYPE_KC_CHILD_ID_CONFIRMED).Count)
        Assert.Equal("", Ui.ShownText())
    End Sub

    <Fact> Public Sub TransactionWithoutCommitIsRolledBack()
        Stubs.FreshDatabase()
        Using dal As New SqlDataAccessLayer
            dal.CreateConnection(Stubs.ConnectionString)
            dal.BeginTransaction()
            dal.Query = "G_ExtrasData_InsertRecord"
            For Each p In {("@ExtraID", "1"), ("@RecordType", "0"), ("@SchoolID", "-1"), ("@KeyValue", "-1"), ("@Data1", "Uncommitted")}
                dal.AddParameter(p.Item1, p.Item2)
            Next
            Assert.Equal(1, dal.ExecuteNonQuery())
        End Using
        ' The insert counts one row inside the transaction, but Dispose without a commit must undo
        ' it, so this read after the Using block finds nothing for key -1.
        Assert.Null(Setup.Saved(RecType.RECTYPE_COMPANY_PASSWORD, "-1"))
    End Sub
End Class
