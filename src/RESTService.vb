' Talks to a remote REST service to fetch provider group agency lists, look up child IDs and
' upload attendance, getting a fresh bearer token for every request. Each public method builds its
' URL from KinderConnectServiceUrl, awaits GetAuthenticateHeader, sends the request and passes the
' response to Deserialize. GetAuthenticateHeader loads an encrypted credential record from the
' database and decrypts it into the shared awsSecret field. It then posts a client-credentials
' grant with that value as Basic auth. The decrypt step must run before the Basic header is built,
' and GetAuthenticateHeader does them in that order.
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Web.Script.Serialization
Imports System.Text
Imports System.IO
Imports System.Security.Cryptography

Public Class RESTService

#Region "Private Class Members"

    ''' <summary>
    ''' Form body for the token request, sent through FormUrlEncodedContent as
    ''' grant_type=client_credentials.
    ''' </summary>
    Private ReadOnly authContent As New Dictionary(Of String, String) From {
        {"grant_type", "client_credentials"}
    }
    ''' <summary>
    ''' Key handed to Rijndael by both the encrypt and decrypt paths, so stored data only decrypts
    ''' if it was encrypted with this same key and IV array.
    ''' </summary>
    Private ReadOnly awsSalt As Byte() = New Byte() {0, 0, 0, 0, 0, 0, 0, 0, 0}
    ''' <summary>
    ''' Written only by DecryptAwsSecret and read by GetAuthenticateHeader as the Basic credential.
    ''' </summary>
    Dim awsSecret As String

#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Builds the record key from the service URL's state code. If StateMappings maps the URL to
    ''' "XX", the key is AWS_CREDENTIALS_ENCRYPTED followed by "_XX"; with no mapping, the bare
    ''' constant is used. A missing record throws InvalidOperationException instead of returning
    ''' Nothing.
    ''' </summary>
    Private Function GetAwsSecretDataRecord() As ExtrasDataRecord
        Dim records = StoredProcedures.GetExtrasDataRecords(RecType.RECTYPE_KC_COGNITO_AUTH)

        Dim stateCode As String = Nothing
        Constants.StateMappings.TryGetValue(KinderConnectServiceUrl, stateCode)

        Dim key As String = Constants.AWS_CREDENTIALS_ENCRYPTED & If(String.IsNullOrEmpty(stateCode), "", "_" & stateCode)
        Dim record As ExtrasDataRecord = Nothing
        If records.TryGetValue(key, record) = False Then
            Throw New InvalidOperationException("Unable to find AWS credentials in the database.")
        End If

        Return record
    End Function

    ''' <summary>
    ''' Base64-decodes the input and decrypts it with RijndaelManaged defaults (CBC, PKCS7 padding).
    ''' Bad Base64 throws FormatException and a wrong key or padding throws CryptographicException;
    ''' either way awsSecret keeps its previous value.
    ''' </summary>
    Private Sub DecryptAwsSecret(encodedString As String)
        Using rjndl = New RijndaelManaged
            Using memStream = New MemoryStream(Convert.FromBase64String(encodedString))
                Using decryptor As ICryptoTransform = rjndl.CreateDecryptor(awsSalt, New Byte(15) {})

                    Using cryptoStream = New CryptoStream(memStream, decryptor, CryptoStreamMode.Read)

                        Using streamReader = New StreamReader(cryptoStream)
                            awsSecret = streamReader.ReadToEnd()
                            ' Leaving early still disposes every enclosing Using block.
                            Exit Sub
                        End Using
                    End Using
                End Using
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Encrypts the Base64 of the ASCII bytes of authString, then feeds the result back through
    ''' DecryptAwsSecret, so awsSecret ends up holding that Base64 text. Non-ASCII characters become
    ''' "?" before encoding.
    ''' </summary>
    Private Sub EncryptAwsSecret(authString As String)
        Dim rjndl = New RijndaelManaged
        Using ms = New MemoryStream()
            Dim encoded As String

            Using encryptor As ICryptoTransform = rjndl.CreateEncryptor(awsSalt, New Byte(15) {})

                Using cs = New CryptoStream(ms, encryptor, CryptoStreamMode.Write)

                    Using sw = New StreamWriter(cs)
                        sw.Write(Convert.ToBase64String(Encoding.ASCII.GetBytes(authString)))
                        sw.Close()
                    End Using

                    cs.Close()
                End Using
            End Using

            ms.Close()
            ' ToArray is read only after the CryptoStream has closed, because closing it writes
            ' the final padded block; reading earlier would give truncated ciphertext.
            encoded = Convert.ToBase64String(ms.ToArray)
            DecryptAwsSecret(encoded)
        End Using
    End Sub

    Private Async Function GetAuthenticateHeader() As Task(Of AuthenticationHeaderValue)

        'Retrieve the AWS auth string
        Dim awsString = GetAwsSecretDataRecord().Data1
        DecryptAwsSecret(awsString)

        Using httpClient As New HttpClient

            Dim authURL As String = Nothing
            ' URLs with no entry in AuthURLs fall back to uatAuthURL.
            If Not Constants.AuthURLs.TryGetValue(KinderConnectServiceUrl, authURL) Then authURL = Constants.uatAuthURL

            Dim request As New HttpRequestMessage(HttpMethod.Post, authURL)
            ' The decrypted text is sent unchanged, so it must already be in Basic credential
            ' form.
            request.Headers.Authorization = New AuthenticationHeaderValue("Basic", awsSecret)
            request.Content = New FormUrlEncodedContent(authContent)
            request.Content.Headers.ContentType = New MediaTypeHeaderValue("application/x-www-form-urlencoded")

            Dim responseMessage As HttpResponseMessage = Await httpClient.SendAsync(request)
            Dim response As BearerToken = Await Deserialize(Of BearerToken)(responseMessage)

            Return New AuthenticationHeaderValue("Bearer", response.access_token)
        End Using
    End Function

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' The password travels as a path segment of the GET URL, and each call fetches a new token
    ''' first.
    ''' </summary>
    Public Async Function RequestProviderGroupAgencyList(password As String) As Task(Of AgencyListResponse)
        Dim sURL As String = String.Format("{0}/Provider/Groupagency/{1}", KinderConnectServiceUrl, password)

        Using httpClient As New HttpClient
            Dim request As New HttpRequestMessage(HttpMethod.Get, sURL)
            With request.Headers
                .Authorization = Await GetAuthenticateHeader()
            End With
            Dim responseMessage As HttpResponseMessage = Await httpClient.SendAsync(request)
            Return Await Deserialize(Of AgencyListResponse)(responseMessage)
        End Using
    End Function

    Public Async Function RequestChildIDList(agencyID As Integer,
                                             providerID As Integer,
                                             password As String,
                                             dob As Date,
                                             fName As String,
                                             mInitial As String,
                                             lName As String) As Task(Of ChildIDResponse)
        Dim sURL As String = String.Format("{0}/Child/IDList/", KinderConnectServiceUrl)

        Using httpClient As New HttpClient
            Dim request As New HttpRequestMessage(HttpMethod.Post, sURL)
            With request.Headers
                .Authorization = Await GetAuthenticateHeader()
            End With

            ' These keys become the JSON property names. dob.ToString uses the current culture's
            ' date format, so the text sent depends on the machine's settings.
            Dim dictionary As New Dictionary(Of String, String) From {
                {"AgencyID", agencyID.ToString},
                {"ProviderID", providerID.ToString},
                {"Password", password},
                {"DateOfBirth", dob.ToString},
                {"FirstName", fName},
                {"MiddleInitial", mInitial},
                {"LastName", lName}
            }
            request.Content = New StringContent(New JavaScriptSerializer().Serialize(dictionary), Encoding.UTF8, "application/json")

            Dim responseMessage As HttpResponseMessage = Await httpClient.SendAsync(request)
            Return Await Deserialize(Of ChildIDResponse)(responseMessage)
        End Using
    End Function

    ''' <summary>
    ''' jsonToPost is posted as given; no validation or reformatting happens here.
    ''' </summary>
    Public Async Function TransmitAttendance(jsonToPost As String) As Task(Of UploadAttendanceResponse)
        Dim sURL As String = String.Format("{0}/Attendance", KinderConnectServiceUrl)

        Using httpClient As New HttpClient
            Dim request As New HttpRequestMessage(HttpMethod.Post, sURL)

            With request.Headers
                .Authorization = Await GetAuthenticateHeader()
            End With
            request.Content = New StringContent(jsonToPost, Encoding.UTF8, "application/json")

            Dim responseMessage As HttpResponseMessage = Await httpClient.SendAsync(request)
            Return Await Deserialize(Of UploadAttendanceResponse)(responseMessage)
        End Using
    End Function

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Reads the body as a string whatever the status code, and JavaScriptSerializer maps the JSON
    ''' property names onto T's members.
    ''' </summary>
    Private Async Function Deserialize(Of T)(response As HttpResponseMessage) As Task(Of T)
        Dim jsonResponse As String = Await response.Content.ReadAsStringAsync

        Return New JavaScriptSerializer().Deserialize(Of T)(jsonResponse)
    End Function

#End Region

End Class
