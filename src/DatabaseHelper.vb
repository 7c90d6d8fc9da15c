' Keeps one process-wide connection string and converts raw column values into .NET values.
' DatabaseConnection must be set before GetDatabaseVersion runs, because that method opens its
' connection with whatever GetConnectionString returns. The Nullable helpers turn both Nothing and
' DBNull into a null or sentinel result, and they convert any other value directly, so a value
' that cannot be converted throws. ReadBytes and CompareByteArrays read binary columns and compare
' them.
Option Compare Binary
Option Explicit On
Option Strict On
Option Infer Off

Imports System.Data
Imports System.Data.SqlClient

Public NotInheritable Class DatabaseHelper
    ''' <summary>
    ''' Starts empty and stays shared by every caller until the write-only property replaces it.
    ''' </summary>
    Shared _databaseConnection As String = String.Empty

    Public Shared WriteOnly Property DatabaseConnection() As String
        Set(ByVal value As String)
            _databaseConnection = value
        End Set
    End Property

    Public Shared Sub ClearConnectionPools()
        SqlClient.SqlConnection.ClearAllPools()
    End Sub


    ''' <summary>
    ''' Any failure, including a missing connection string or an unparsable value, is caught, and
    ''' the method then returns Version 0.0.
    ''' </summary>
    Public Shared Function GetDatabaseVersion() As System.Version
        Dim databaseVersion As System.Version = New System.Version()

        Try
            Using dataAccessLayer As New SqlDataAccessLayer()
                dataAccessLayer.CreateConnection(GetConnectionString())

                ' With every argument left at default, the function lists extended properties at
                ' database level, filtered to the one named VER.
                dataAccessLayer.Query = "SELECT value FROM fn_listextendedproperty('VER', default, default, default, default, default, default)"

                Dim verObj As Object = dataAccessLayer.ExecuteScalar()

                If verObj IsNot Nothing Then
                    Dim strVer As String = verObj.ToString()
                    Dim verParts() As String = strVer.Split("."c)
                    If verParts.Length = 3 Then strVer = strVer & ".0"
                    databaseVersion = New System.Version(strVer)
                End If
            End Using
        Catch
        End Try

        Return databaseVersion
    End Function

    Friend Shared Function GetConnectionString() As String
        Return _databaseConnection
    End Function

    Friend Shared Function NullableString(ByVal value As Object) As String
        If value Is Nothing Then
            Return Nothing
        ElseIf value Is System.DBNull.Value Then
            Return Nothing
        Else
            ' Surrounding whitespace is removed, so "  abc " becomes "abc".
            Return CStr(value).Trim()
        End If
    End Function

    ''' <summary>
    ''' Returns the Constants.NullDate sentinel instead of a nullable value, so callers must compare
    ''' against that constant to detect a missing date.
    ''' </summary>
    Friend Shared Function NullableDate(ByVal value As Object) As Date
        If value Is Nothing Then
            Return Constants.NullDate
        ElseIf value Is System.DBNull.Value Then
            Return Constants.NullDate
        Else
            Return CDate(value)
        End If
    End Function

    Friend Shared Function NullableBoolean(ByVal value As Object) As Boolean?
        If value Is Nothing Then
            Return Nothing
        ElseIf value Is System.DBNull.Value Then
            Return Nothing
        Else
            Return CBool(value)
        End If
    End Function

    Friend Shared Function NullableDecimal(ByVal value As Object) As Decimal?
        If value Is Nothing Then
            Return Nothing
        ElseIf value Is System.DBNull.Value Then
            Return Nothing
        Else
            Return CDec(value)
        End If
    End Function

    Friend Shared Function ReadBytes(ByVal dataReader As SqlDataReader, ByVal ordinal As Integer) As Byte()
        If dataReader Is Nothing Then
            Throw New ArgumentNullException("dataReader")
        End If

        Dim bytes As Byte() = Nothing

        If Not dataReader.IsDBNull(ordinal) Then
            ' A call to GetBytes with a null buffer returns the total length; for a 16-byte value,
            ' New Byte(15) makes 16 elements, and an empty non-null value gives a zero-length
            ' array.
            bytes = New Byte(Convert.ToInt32(dataReader.GetBytes(ordinal, 0, Nothing, 0, 0)) - 1) {}
            dataReader.GetBytes(ordinal, 0, bytes, 0, bytes.Length)
        End If

        Return bytes
    End Function

    ''' <summary>
    ''' Two Nothing arrays count as equal; otherwise the lengths must match and the loop stops at
    ''' the first byte that differs.
    ''' </summary>
    Friend Shared Function CompareByteArrays(ByVal aryA() As Byte, ByVal aryB() As Byte) As Boolean
        If aryA Is Nothing AndAlso aryB Is Nothing Then
            Return True
        ElseIf aryA Is Nothing OrElse aryB Is Nothing Then
            Return False
        ElseIf aryA.Length <> aryB.Length Then
            Return False
        Else
            For index As Integer = 0 To aryA.Length - 1
                If aryA(index) <> aryB(index) Then
                    Return False
                End If
            Next
            Return True
        End If
    End Function

End Class
