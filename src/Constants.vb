''' <summary>
''' Holds the shared fixed values: production provider-site and vendor API base addresses for five
''' states, a token endpoint for each API base, a state code for each API base, attendance type
''' names, and sentinel values for missing strings and dates. The two dictionaries use the API base
''' constants as keys, so a caller picks one API base and uses that same string to look up both its
''' token endpoint and its state code.
''' </summary>
Public NotInheritable Class Constants

    ''' <summary>
    ''' A String constant whose value is Nothing, so callers can pass or compare a typed null
    ''' string.
    ''' </summary>
    Public Const NullString As String = Nothing


    ''' <summary>
    ''' A token endpoint that is not among the AuthURLs entries, so a lookup by API base never
    ''' returns it.
    ''' </summary>
    Public Const uatAuthURL = "https://cteccontractors.auth.us-west-1.amazoncognito.com/oauth2/token"
    Public Const NewYorkProviderProd As String = "https://www.ccta-newyork.com/Provider"
    Public Const NewYorkApiProd As String = "https://ccta-newyork.com/vendorapi/api/v3"

    Public Const MissouriProviderProd As String = "https://ccbis.mo.gov/KinderConnect"
    Public Const MissouriApiProd As String = "https://ccbis.mo.gov/api/vendor/api/v3"

    Public Const LouisianaProviderProd As String = "https://ldoecc.com/kinderconnect/"
    Public Const LouisianaApiProd As String = "https://ldoecc.com/vendorapi/api/v3"

    Public Const ArizonaProviderProd As String = "https://azcces.com/kinderconnect/"
    Public Const ArizonaApiProd As String = "https://azcces.com/vendorapi/api/v3"

    Public Const TexasProviderProd As String = "https://childcare.twc.texas.gov/KinderConnect"
    Public Const TexasApiProd As String = "https://childcare.twc.texas.gov/vendorapi/api/v3"

    ''' <summary>
    ''' This stands for "no date". DatabaseHelper.NullableDate returns it for Nothing and DBNull.
    ''' </summary>
    Public Const NullDate As DateTime = #1/1/1900#

    ''' <summary>
    ''' Keys are compared with the default ordinal, case-sensitive comparer, so a base address that
    ''' differs in case or has a trailing slash is not found, and the indexer throws
    ''' KeyNotFoundException.
    ''' </summary>
    Public Shared AuthURLs As New Dictionary(Of String, String) From {
        {NewYorkApiProd, "https://ctec-nyprod.auth.us-west-1.amazoncognito.com/oauth2/token"},
        {MissouriApiProd, "https://missouri.auth.us-west-1.amazoncognito.com/oauth2/token"},
        {LouisianaApiProd, "https://cteclouisiana.auth.us-west-1.amazoncognito.com/oauth2/token"},
        {ArizonaApiProd, "https://ctecarizona.auth.us-west-1.amazoncognito.com/oauth2/token"},
        {TexasApiProd, "https://ctectexas.auth.us-west-1.amazoncognito.com/oauth2/token"}
    }

    ''' <summary>
    ''' Uses the same five keys as AuthURLs, so any API base that has a token endpoint also has a
    ''' two-letter state code.
    ''' </summary>
    Public Shared StateMappings As New Dictionary(Of String, String) From {
        {NewYorkApiProd, "NY"},
        {MissouriApiProd, "MO"},
        {LouisianaApiProd, "LA"},
        {ArizonaApiProd, "AZ"},
        {TexasApiProd, "TX"}
    }


    ''' <summary>
    ''' Serves only as a named group of string constants, each equal to its own member name.
    ''' </summary>
    Public Structure AttendanceType
        Public Const TimeInOut As String = "TimeInOut"
        Public Const TotalHours As String = "TotalHours"
        Public Const Sick As String = "Sick"
        Public Const Excused As String = "Excused"
        Public Const Unexcused As String = "Unexcused"
    End Structure

    Public Const AWS_CREDENTIALS_ENCRYPTED As String = "AWS_CREDENTIALS_ENCRYPTED"

End Class
