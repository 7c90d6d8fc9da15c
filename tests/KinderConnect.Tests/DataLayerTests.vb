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
        Assert.Null(Setup.Saved(RecType.RECTYPE_COMPANY_PASSWORD, "-1"))
    End Sub
End Class
