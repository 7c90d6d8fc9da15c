Imports Microsoft.VisualBasic.CompilerServices
Imports System.Data.SqlClient

''' <summary>
''' Static helper with no instance state. PostExtraTrackingRecord posts usage details to a remote
''' tracking endpoint and passes the reply to ParseResponse. ParseResponse may store a denial
''' reason, which AccessDeniedMessage then turns into user-facing text. The database methods below
''' are independent of that flow.
''' </summary>
Friend NotInheritable Class ExtraTracking
    Public Sub New()
    End Sub

    Private Const TRACKING_URL As String = "https://www.extras-tracking.example/registration/submit_extra_information.aspx"

    ''' <summary>
    ''' Returned by AccessDeniedMessage when the latest tracking reply denied access without giving
    ''' a reason.
    ''' </summary>
    Private Const STANDARD_DENIED_MESSAGE As String = "The functionality that this Extra provides is no longer supported by Zalnevel.  We apologize for any inconvenience that this may cause."
    ''' <summary>
    ''' Substituted when the reason sent by the server equals "version update required" in any
    ''' letter case.
    ''' </summary>
    Private Const STANDARD_VERSION_MESSAGE As String = "Your version of this Extra does not meet the minimum version requirement. You will need to update to the most recent version." & vbNewLine & vbNewLine _
    & "Close the Extra and return to Zalnevel:" & vbNewLine _
    & "Use the (Utilities - Zalnevel Extras - Add/Enable Extras) menu item to take you directly to the Extras download page."

    ''' <summary>
    ''' Decoded back to a string with UTF-8 on every post and sent as the CS form field.
    ''' </summary>
    Private Shared CS() As Byte = Text.Encoding.UTF8.GetBytes("TRACKING_KEY_PLACEHOLDER")
    Private Shared _specificDeniedMessage As String = String.Empty

    ''' <summary>
    ''' Meant to be read after PostExtraTrackingRecord returns False. An empty reason gives the
    ''' standard text, the special version phrase gives the version text, and any other reason is
    ''' returned exactly as the server sent it.
    ''' </summary>
    Public Shared ReadOnly Property AccessDeniedMessage() As String
        Get
            If _specificDeniedMessage <> String.Empty Then
                If _specificDeniedMessage.ToLower = "version update required" Then
                    Return STANDARD_VERSION_MESSAGE
                Else
                    Return _specificDeniedMessage
                End If
            Else
                Return STANDARD_DENIED_MESSAGE
            End If
        End Get
    End Property

    ''' <param name="companyID">the 8 digit account number (BID)</param>
    ''' <param name="extraID">4 digit ID number of the Extra</param>
    ''' <param name="schoolID">the store id/school id found in SITE</param>
    ''' <param name="zalnevelUser">login ID used by the person using the extra</param>
    ''' <param name="extraVersion">Must be in the format nn.nn.nn.nn (4 parts)</param>
    ''' <returns>
    ''' True if everything is ok and the user has access to use the Extra. 
    ''' False if the extra should terminate itself.
    ''' </returns>
    Public Shared Function PostExtraTrackingRecord(companyID As Integer, extraID As Integer, schoolID As Integer, zalnevelUser As String, data1 As String, data2 As String, extraVersion As String) As Boolean
        Dim rc As Boolean

        ' Together with the next check, this accepts only 10000000 through 99999999. For example,
        ' 1234567 has 7 digits and is rejected.
        If companyID < 1 Then Throw New ArgumentOutOfRangeException("companyID")
        If companyID.ToString.Length <> 8 Then Throw New ArgumentOutOfRangeException("companyID")
        If extraID < 1 Then Throw New ArgumentOutOfRangeException("extraID")
        ' Any positive id passes, as does the special value -1. Zero and every other negative
        ' value are rejected.
        If schoolID < 1 AndAlso schoolID <> -1 Then Throw New ArgumentOutOfRangeException("schoolID")
        ' Concatenating String.Empty turns Nothing into "", so Trim cannot fail on a null
        ' argument. A blank or whitespace-only user is then rejected.
        zalnevelUser = (zalnevelUser & String.Empty).Trim
        If zalnevelUser = String.Empty Then Throw New ArgumentNullException("zalnevelUser")
        ' Only emptiness is checked here. The four-part format named in the doc comment is not
        ' enforced.
        If String.IsNullOrEmpty(extraVersion) Then Throw New ArgumentNullException("extraVersion")
        data1 = (data1 & String.Empty).Trim
        data2 = (data2 & String.Empty).Trim

        ' Cleared before each post so AccessDeniedMessage reflects only the most recent call's
        ' reply.
        _specificDeniedMessage = String.Empty

        ' Argument exceptions thrown above reach the caller. From here on, any failure, such as a
        ' network error, timeout or unreadable reply, is caught and treated as access granted.
        Try
            ' Each free-text field is capped at 255 characters before it is posted.
            If zalnevelUser.Length > 255 Then zalnevelUser = zalnevelUser.Substring(0, 255)
            If data1.Length > 255 Then data1 = data1.Substring(0, 255)
            If data2.Length > 255 Then data2 = data2.Substring(0, 255)

            Dim responseBody As String = String.Empty

            Using wc As Net.WebClient = New Net.WebClient

                Dim values As Specialized.NameValueCollection = New Specialized.NameValueCollection(8)
                values.Add("CS", Text.Encoding.UTF8.GetString(CS))
                values.Add("BID", companyID.ToString)
                values.Add("ExtraID", extraID.ToString)
                values.Add("SchoolID", schoolID.ToString)
                values.Add("ZalnevelUser", zalnevelUser)
                values.Add("Data1", data1)
                values.Add("Data2", data2)
                values.Add("ExtraVersion", extraVersion)

                ' WebClient.UploadValues sends the collection as a form-encoded POST and returns
                ' the raw reply bytes. It throws on HTTP error statuses, and the catch below turns
                ' that into True.
                Dim response As Byte() = wc.UploadValues(TRACKING_URL, "POST", values)

                ' Trimmed so that surrounding whitespace or a trailing newline does not break the
                ' exact comparisons in ParseResponse.
                responseBody = New Text.UTF8Encoding().GetString(response).Trim
            End Using

            rc = ParseResponse(responseBody)

        Catch ex As Exception

            ' If the tracking service cannot be reached, the Extra keeps running.
            rc = True

        End Try

        Return rc
    End Function

    ''' <returns>
    ''' True if everything is ok and the user has access to use the extra.
    ''' False if the extra should terminate itself.
    ''' </returns>
    Private Shared Function ParseResponse(responseBody As String) As Boolean
        Dim rc As Boolean

        Try

            ' A bare "true" or "false", in any letter case, decides the result without a reason.
            If responseBody.ToLower = "true" Then
                rc = True
                Exit Try
            End If

            If responseBody.ToLower = "false" Then
                rc = False
                Exit Try
            End If

            ' Any other reply must have the form flag|reason. Replies that do not split into
            ' exactly two parts, such as "ok" or "a|b|c", grant access.
            Dim temp As String() = responseBody.Split("|"c)
            If temp.Length <> 2 Then
                rc = True
                Exit Try
            End If

            ' For example, "TRUE|anything" returns True and the reason is ignored.
            If temp(0).ToLower = "true" Then
                rc = True
                Exit Try
            End If

            ' Any other first part denies access. For example, "false|Version Update Required"
            ' stores that reason, so AccessDeniedMessage returns the version text.
            _specificDeniedMessage = temp(1).Trim
            rc = False

        Catch ex As Exception

            ' An unexpected error grants access, matching the behaviour of
            ' PostExtraTrackingRecord.
            rc = True

        End Try

        Return rc
    End Function

    ''' <summary>
    ''' Runs a parameterized scalar query for the user id. It returns "" when no row matches and
    ''' also for a NULL column, because DBNull converts to an empty string. Connection and query
    ''' errors are rethrown unchanged.
    ''' </summary>
    Shared Function GetZalnevelUserName(userId As Integer, dbConnectionString As String) As String
        Try
            Dim zalnevelUserName As String = ""
            Using sqlConn1 As New SqlConnection(dbConnectionString)
                sqlConn1.Open()
                Using comm1 As New SqlCommand("SELECT UserName FROM G_ZalnevelUser WHERE ZalneVelUserId = @UserId", sqlConn1) With {
                .CommandType = CommandType.Text
                }
                    comm1.Parameters.AddWithValue("@UserId", userId)
                    Dim returnVal = comm1.ExecuteScalar
                    If returnVal IsNot Nothing Then
                        zalnevelUserName = returnVal.ToString
                    End If
                End Using
            End Using
            Return zalnevelUserName
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The three-part table name means the query targets that database on the server, whatever the
    ''' connection's default database is. It returns "" when there is no row or the value is NULL,
    ''' and errors are rethrown.
    ''' </summary>
    Shared Function GetMinVersionOfExtra(extraID As Integer, dbConnectionString As String) As String
        'Returns the value of MinVersionRequired from Extra Status table
        Try
            Dim minVersionRequired As String = ""
            Using sqlConn1 As New SqlConnection(dbConnectionString)
                sqlConn1.Open()
                Using comm1 As New SqlCommand("SELECT MinVersionRequired FROM [BAM].[dbo].ExtraStatus WHERE ExtraID = @ExtraID", sqlConn1) With {
                .CommandType = CommandType.Text
                }
                    comm1.Parameters.AddWithValue("@ExtraID", extraID)
                    Dim returnVal = comm1.ExecuteScalar
                    If returnVal IsNot Nothing Then
                        minVersionRequired = returnVal.ToString
                    End If
                End Using
            End Using
            Return minVersionRequired
        Catch
            Throw
        End Try
    End Function

    Shared Function GetBAMId(schoolID As Integer, dbConnectionString As String) As Integer
        Dim bamid As Integer
        Using sqlConn1 As New SqlConnection(dbConnectionString)
            sqlConn1.Open()
            ' Reads a database-level extended property through fn_listextendedproperty. Only the
            ' first row's value is used.
            Using comm1 As New SqlCommand("SELECT value FROM fn_listextendedproperty('IKN', default, default, default, default, default, default )", sqlConn1) With {
                .CommandType = CommandType.Text
            }
                Dim returnVal = comm1.ExecuteScalar
                If returnVal IsNot Nothing Then
                    ' Dashes are stripped and the first 8 characters are converted. For example,
                    ' "1234-5678-90" becomes "1234567890", then "12345678", giving 12345678. Fewer
                    ' than 8 remaining characters, or non-digits, throw. With no row, 0 is
                    ' returned.
                    bamid = CInt(Replace(DirectCast(returnVal, String), "-", "").Substring(0, 8))

                End If
            End Using
        End Using
        Return bamid
    End Function

    ''' <summary>
    ''' Inserts one event-log row through a stored procedure, stamped with local time and this
    ''' machine's name. All errors propagate to the caller.
    ''' </summary>
    Shared Sub LogToZalnevel(logSeverity As Integer, logType As Integer, logComponent As Integer, zalnevelUserId As Integer, schoolId As Integer, message As String, dbConnectionString As String)
        Dim ex As Exception
        Try
            Using command = New SqlCommand()
                Using cn = New SqlConnection(dbConnectionString)
                    cn.Open()
                    command.Connection = cn
                    command.CommandType = CommandType.StoredProcedure


                    command.CommandText = "[G_EventLog_Insert]"
                    command.Parameters.AddWithValue("@Severity", logSeverity)
                    command.Parameters.AddWithValue("@EventType", logType)
                    command.Parameters.AddWithValue("@Component", logComponent)
                    command.Parameters.AddWithValue("@EventDate", DateTime.Now)
                    command.Parameters.AddWithValue("@ZalnevelUserID", zalnevelUserId)
                    command.Parameters.AddWithValue("@Computer", Environment.MachineName)
                    command.Parameters.AddWithValue("@EventMessage", message)
                    command.Parameters.AddWithValue("@SchoolID", schoolId)
                    ' Zero affected rows is treated as a failed insert and reported by throwing
                    ' DBConcurrencyException.
                    If command.ExecuteNonQuery() = 0 Then
                        Throw New DBConcurrencyException()
                    End If
                    cn.Close()
                End Using
            End Using
        Catch ex
            Throw
        End Try
    End Sub
End Class
