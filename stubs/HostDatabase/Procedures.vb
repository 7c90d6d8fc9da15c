' Stand-in for the host's SQL Server database (TDS server for the KinderConnect program's calls); not the real product.
Imports System.Text.RegularExpressions

''' <summary>
''' The stored procedures and the few text queries the program sends (see /work/shared/db-calls.md),
''' each done on the tables in Store. Values always come in as parameters; there is no SQL engine.
''' </summary>
Friend Module Procedures
    Private Const CmdInsert As UShort = 195, CmdDelete As UShort = 196, CmdUpdate As UShort = 197

    ' Each procedure with the parameters it takes (as db-calls.md lists them).
    Private ReadOnly Procs As New Dictionary(Of String, KeyValuePair(Of String, Func(Of Session, Args, Outcome)))(StringComparer.OrdinalIgnoreCase)

    Private Sub Define(name As String, parameters As String, run As Func(Of Session, Args, Outcome))
        Procs.Add(name, New KeyValuePair(Of String, Func(Of Session, Args, Outcome))(parameters, run))
    End Sub

    Sub New()
        Define("G_ZalneVelUser_Read", "ZalneVelUserID", AddressOf UserRead)
        Define("G_Schools_GetInfoWithRegionsByUserID", "ZalneVelUserId", AddressOf SchoolsForUser)
        Define("G_ExtrasData_GetInfoByExtraId", "ExtraID", AddressOf ExtrasGet)
        Define("G_ExtrasData_InsertRecord", "ExtraID RecordType SchoolID KeyValue Data1 Data2", AddressOf ExtrasInsert)
        Define("G_ExtrasData_UpdateRecord", "ExtraDataID ExtraID RecordType SchoolID KeyValue Data1 Data2", AddressOf ExtrasUpdate)
        Define("G_ExtrasData_DeleteRecord", "ExtraDataID", AddressOf ExtrasDelete)
        Define("G_UserDefinedField_GetInfoForKinderConnect", "", AddressOf FieldsForKinderConnect)
        Define("G_UserDefinedField_Read", "UserDefinedFieldID", AddressOf FieldRead)
        Define("G_UserDefinedData_Insert", "UserDefinedFieldId TargetId DecValue", AddressOf DataInsert)
        Define("G_UserDefinedData_Delete", "UserDefinedDataID", AddressOf DataDelete)
        Define("G_UserDefinedData_Update", "UserDefinedDataId UserDefinedFieldId TargetId DecValue originalUserDefinedFieldId originalTargetId originalDecValue", AddressOf DataUpdate)
        Define("KinderConnect_GetChildrenAndIDs", "SchoolID AgencyUdfId", AddressOf ChildrenAndIds)
        Define("AR_TimeCard_GetInfoForKinderConnectPost", "SchoolID UdfFieldId StartDate EndDate", AddressOf TimeCards)
        Define("G_EventLog_Insert", "Severity EventType Component EventDate ZalnevelUserID Computer EventMessage SchoolID", AddressOf EventLogInsert)
    End Sub

    Public Function Execute(s As Session, name As String, a As Args) As Outcome
        Dim proc As KeyValuePair(Of String, Func(Of Session, Args, Outcome)) = Nothing
        If Not Procs.TryGetValue(name, proc) Then Throw New SqlFault(2812, "Could not find stored procedure '" & name & "'.")
        Dim known As String() = proc.Key.Split(" "c)
        For Each given As String In a.Names
            ' Only names the call gives are checked against the list. A parameter the procedure
            ' lists but the call leaves out is not reported here, whereas SQL Server raises error
            ' 201 when a parameter without a default is missing.
            If Not known.Contains(given, StringComparer.OrdinalIgnoreCase) Then Throw New SqlFault(8145, "@" & given & " is not a parameter for procedure " & name & ".")
        Next
        a.Procedure = name
        Return proc.Value(s, a)
    End Function

    ''' <summary>
    ''' This stub accepts the property name followed by any number of default or NULL arguments,
    ''' including none. SQL Server's fn_listextendedproperty takes exactly seven arguments and
    ''' rejects a shorter call. A NULL or default property name, which SQL Server treats as "all
    ''' properties", does not match here.
    ''' </summary>
    Private ReadOnly ExtendedPropertyQuery As New Regex(
        "^\s*SELECT\s+value\s+FROM\s+(?:sys\.)?fn_listextendedproperty\s*\(\s*N?'(?<name>[^']*)'(?:\s*,\s*(?:default|NULL))*\s*\)\s*;?\s*$",
        RegexOptions.IgnoreCase)
    Private ReadOnly UserNameQuery As New Regex(
        "^\s*SELECT\s+\[?UserName\]?\s+FROM\s+(?:\[?dbo\]?\.)?\[?G_ZalnevelUser\]?\s+WHERE\s+\[?ZalneVelUserId\]?\s*=\s*@(?<param>\w+)\s*;?\s*$",
        RegexOptions.IgnoreCase)

    ''' <summary>The text queries: a database extended property, and a user's name by id.</summary>
    Public Function Query(s As Session, text As String, a As Args) As Outcome
        Dim m As Match = ExtendedPropertyQuery.Match(text)
        If m.Success Then
            Dim name As String = m.Groups("name").Value
            Return Store.Read(s, Function(d) Pick(d.Tables("ExtendedProperty"), Function(r) String.Equals(Txt(r, "Name"), name, StringComparison.OrdinalIgnoreCase), "Name", "value=Value"))
        End If
        m = UserNameQuery.Match(text)
        If m.Success Then
            Dim id As Integer = a.Int(m.Groups("param").Value)
            Return Store.Read(s, Function(d) Pick(d.Tables("G_ZalnevelUser"), Function(r) Int(r, "ZalneVelUserID") = id, "ZalneVelUserID", "UserName"))
        End If
        ' Only the two statement shapes above are recognized in this stub. Any other text, even
        ' valid T-SQL, ends here with error 208, whereas SQL Server would parse and run it.
        Dim source As Match = Regex.Match(text, "\bFROM\s+([\[\]\w.]+)", RegexOptions.IgnoreCase)
        Throw New SqlFault(208, If(source.Success, "Invalid object name '" & source.Groups(1).Value.Replace("[", "").Replace("]", "") & "'.",
                                   "This stand-in database does not handle the statement: " & Left(text.Trim(), 100)))
    End Function

    ' ---- helpers ------------------------------------------------------------------------------

    Private Function Rows(t As DataTable) As IEnumerable(Of DataRow)
        Return t.Rows.Cast(Of DataRow)()
    End Function

    Private Function Int(r As DataRow, column As String) As Integer
        ' NULL reads as 0 here, so a filter such as Int(r, column) = id also matches NULL rows
        ' when id is 0. Under SQL Server's default ANSI_NULLS setting, a NULL never equals a value
        ' in a WHERE clause.
        Return If(IsDBNull(r(column)), 0, Convert.ToInt32(r(column)))
    End Function

    Private Function Txt(r As DataRow, column As String) As String
        Return If(IsDBNull(r(column)), "", Convert.ToString(r(column), Globalization.CultureInfo.InvariantCulture))
    End Function

    Private Function ResultType(t As Type) As Type
        If t Is GetType(Boolean) OrElse t Is GetType(Date) Then Return t
        If t Is GetType(Integer) OrElse t Is GetType(Short) OrElse t Is GetType(Byte) OrElse t Is GetType(Long) Then Return GetType(Integer)
        Return GetType(String)
    End Function

    ''' <summary>
    ''' The rows of a table that match, ordered by the first column named, as a result set of the
    ''' other columns ("Alias=Column" renames one).
    ''' </summary>
    Private Function Pick(t As DataTable, where As Func(Of DataRow, Boolean), orderBy As String, ParamArray columns As String()) As Outcome
        Dim rs As New ResultSet()
        Dim sources As New List(Of String)
        For Each c As String In columns
            Dim parts As String() = c.Split("="c)
            Dim source As String = parts(parts.Length - 1)
            rs.Col(parts(0), ResultType(t.Columns(source).DataType))
            sources.Add(source)
        Next
        For Each r As DataRow In Rows(t).Where(where).OrderBy(Function(x) x(orderBy), Comparer(Of Object).Default)
            rs.Row(sources.Select(Function(c) r(c)).ToArray())
        Next
        Return Outcome.Of1(rs)
    End Function

    Private Function NextId(t As DataTable, column As String) As Integer
        Return If(t.Rows.Count = 0, 1, Rows(t).Max(Function(r) Int(r, column)) + 1)
    End Function

    ''' <summary>Adds a row with the next id in idColumn and the given values.</summary>
    Private Function InsertRow(s As Session, table As String, idColumn As String, values As Dictionary(Of String, Object)) As Outcome
        Return Store.Write(s,
            Function(d)
                Dim t As DataTable = d.Tables(table)
                Dim r As DataRow = t.NewRow()
                r(idColumn) = NextId(t, idColumn)
                SetAll(r, values)
                t.Rows.Add(r)
                Return Outcome.Wrote(CmdInsert, 1)
            End Function)
    End Function

    ' ---- users, schools -----------------------------------------------------------------------

    Private Function UserRead(s As Session, a As Args) As Outcome
        Dim id As Integer = a.Int("ZalneVelUserID")
        Return Store.Read(s, Function(d) Pick(d.Tables("G_ZalnevelUser"), Function(r) Int(r, "ZalneVelUserID") = id, "ZalneVelUserID",
            "Title", "Identifier", "UserName", "UserGroupTID", "IsActive", "FirstName", "MiddleInit", "LastName"))
    End Function

    ''' <summary>The schools the user may see (G_UserSchoolAccess), each with its region.</summary>
    Private Function SchoolsForUser(s As Session, a As Args) As Outcome
        Dim userId As Integer = a.Int("ZalneVelUserId")
        Return Store.Read(s,
            Function(d)
                Dim rs As New ResultSet()
                rs.Col("RegionID", GetType(Integer)).Col("RegionCode", GetType(String)).Col("RegionName", GetType(String)).Col("SortOrder", GetType(Integer))
                rs.Col("SchoolID", GetType(Integer)).Col("SchoolCode", GetType(String)).Col("SchoolName", GetType(String))
                Dim texts As String() = {"Address1", "Address2", "City", "Region", "PostalCode", "AreaCode1", "PhoneNumber1", "AreaCode2", "PhoneNumber2", "AreaCodeFax", "FaxNumber"}
                For Each c As String In texts
                    rs.Col(c, GetType(String))
                Next
                Dim allowed As New HashSet(Of Integer)(Rows(d.Tables("G_UserSchoolAccess")).Where(Function(r) Int(r, "ZalneVelUserID") = userId).Select(Function(r) Int(r, "SchoolID")))
                Dim joined = From school In Rows(d.Tables("G_School"))
                             Where allowed.Contains(Int(school, "SchoolID"))
                             Join region In Rows(d.Tables("G_Region")) On Int(school, "RegionID") Equals Int(region, "RegionID")
                             Order By Int(region, "SortOrder"), Txt(region, "RegionName"), Int(school, "SortOrder"), Txt(school, "SchoolName")
                             Select school, region
                For Each j In joined
                    Dim values As New List(Of Object) From {
                        Int(j.region, "RegionID"), Txt(j.region, "RegionCode"), Txt(j.region, "RegionName"), Int(j.region, "SortOrder"),
                        Int(j.school, "SchoolID"), Txt(j.school, "SchoolCode"), Txt(j.school, "SchoolName")}
                    values.AddRange(texts.Select(Function(c) CObj(Txt(j.school, c))))
                    rs.Row(values.ToArray())
                Next
                Return Outcome.Of1(rs)
            End Function)
    End Function

    ' ---- G_ExtrasData -------------------------------------------------------------------------

    Private ReadOnly ExtrasColumns As String() = {"ExtraDataID", "ExtraID", "RecordType", "SchoolID", "KeyValue", "Data1", "Data2"}

    Private Function ExtrasGet(s As Session, a As Args) As Outcome
        Dim extraId As Integer = a.Int("ExtraID")
        Return Store.Read(s, Function(d) Pick(d.Tables("G_ExtrasData"), Function(r) Int(r, "ExtraID") = extraId, "ExtraDataID", ExtrasColumns))
    End Function

    ' The columns a write sets, read (and checked) before any row changes.
    Private Function ExtrasValues(a As Args) As Dictionary(Of String, Object)
        Return New Dictionary(Of String, Object) From {
            {"ExtraID", a.Int("ExtraID")}, {"RecordType", a.Int("RecordType")}, {"SchoolID", a.Int("SchoolID")},
            {"KeyValue", a.Str("KeyValue")}, {"Data1", a.Str("Data1")}, {"Data2", a.Str("Data2", absent:="")}}
    End Function

    Private Sub SetAll(r As DataRow, values As Dictionary(Of String, Object))
        For Each kv In values
            r(kv.Key) = kv.Value
        Next
    End Sub

    Private Function ExtrasInsert(s As Session, a As Args) As Outcome
        Return InsertRow(s, "G_ExtrasData", "ExtraDataID", ExtrasValues(a))
    End Function

    Private Function ExtrasUpdate(s As Session, a As Args) As Outcome
        Dim id As Integer = a.Int("ExtraDataID")
        Dim values = ExtrasValues(a)
        Return Store.Write(s,
            Function(d)
                Dim found As DataRow() = Rows(d.Tables("G_ExtrasData")).Where(Function(r) Int(r, "ExtraDataID") = id).ToArray()
                For Each r As DataRow In found
                    SetAll(r, values)
                Next
                Return Outcome.Wrote(CmdUpdate, found.Length)
            End Function)
    End Function

    Private Function DeleteWhere(s As Session, table As String, column As String, id As Integer) As Outcome
        Return Store.Write(s,
            Function(d)
                Dim found As DataRow() = Rows(d.Tables(table)).Where(Function(r) Int(r, column) = id).ToArray()
                For Each r As DataRow In found
                    d.Tables(table).Rows.Remove(r)
                Next
                Return Outcome.Wrote(CmdDelete, found.Length)
            End Function)
    End Function

    Private Function ExtrasDelete(s As Session, a As Args) As Outcome
        Return DeleteWhere(s, "G_ExtrasData", "ExtraDataID", a.Int("ExtraDataID"))
    End Function

    ' ---- user defined fields and data ---------------------------------------------------------

    Private Function FieldsForKinderConnect(s As Session, a As Args) As Outcome
        Return Store.Read(s, Function(d) Pick(d.Tables("G_UserDefinedField"),
            Function(r) Txt(r, "TargetType").Equals("Child", StringComparison.OrdinalIgnoreCase) AndAlso Txt(r, "FieldType").Equals("Number", StringComparison.OrdinalIgnoreCase),
            "SortOrder", "UserDefinedFieldID", "Description", "SortOrder", "ToolTip", "Active"))
    End Function

    Private Function FieldRead(s As Session, a As Args) As Outcome
        Dim id As Integer = a.Int("UserDefinedFieldID")
        Return Store.Read(s, Function(d) Pick(d.Tables("G_UserDefinedField"), Function(r) Int(r, "UserDefinedFieldID") = id, "UserDefinedFieldID",
            "UserDefinedFieldID", "Description", "TargetType", "FieldType", "SortOrder", "ToolTip", "Active"))
    End Function

    Private Function DataInsert(s As Session, a As Args) As Outcome
        Return InsertRow(s, "G_UserDefinedData", "UserDefinedDataID", New Dictionary(Of String, Object) From {
            {"UserDefinedFieldID", a.Int("UserDefinedFieldId")}, {"TargetID", a.Int("TargetId")}, {"DecValue", a.Int("DecValue")}})
    End Function

    Private Function DataDelete(s As Session, a As Args) As Outcome
        Return DeleteWhere(s, "G_UserDefinedData", "UserDefinedDataID", a.Int("UserDefinedDataID"))
    End Function

    ''' <summary>Optimistic update: the row changes only while it still holds the original values.</summary>
    Private Function DataUpdate(s As Session, a As Args) As Outcome
        Dim id As Integer = a.Int("UserDefinedDataId")
        Dim fieldId As Integer = a.Int("UserDefinedFieldId"), targetId As Integer = a.Int("TargetId"), value As Integer = a.Int("DecValue")
        Dim oldField As Integer = a.Int("originalUserDefinedFieldId"), oldTarget As Integer = a.Int("originalTargetId"), oldValue As Integer = a.Int("originalDecValue")
        Return Store.Write(s,
            Function(d)
                Dim found As DataRow() = Rows(d.Tables("G_UserDefinedData")).Where(
                    Function(r) Int(r, "UserDefinedDataID") = id AndAlso Int(r, "UserDefinedFieldID") = oldField AndAlso
                                Int(r, "TargetID") = oldTarget AndAlso Int(r, "DecValue") = oldValue).ToArray()
                For Each r As DataRow In found
                    r("UserDefinedFieldID") = fieldId
                    r("TargetID") = targetId
                    r("DecValue") = value
                Next
                Return Outcome.Wrote(CmdUpdate, found.Length)
            End Function)
    End Function

    ' ---- children and time cards --------------------------------------------------------------

    ''' <summary>The field's data row for a person (lowest id first), or Nothing.</summary>
    Private Function FieldValue(d As DataSet, fieldId As Integer, personId As Integer) As DataRow
        Return Rows(d.Tables("G_UserDefinedData")).Where(Function(r) Int(r, "UserDefinedFieldID") = fieldId AndAlso Int(r, "TargetID") = personId).
            OrderBy(Function(r) Int(r, "UserDefinedDataID")).FirstOrDefault()
    End Function

    Private Function ChildrenAndIds(s As Session, a As Args) As Outcome
        Dim schoolId As Integer = a.Int("SchoolID"), fieldId As Integer = a.Int("AgencyUdfId")
        Return Store.Read(s,
            Function(d)
                Dim rs As New ResultSet()
                rs.Col("PcPersonID", GetType(Integer)).Col("FirstName", GetType(String)).Col("Middle", GetType(String)).Col("LastName", GetType(String))
                rs.Col("DOB", GetType(Date)).Col("ChildUDFDataPk", GetType(Integer)).Col("KcChildID", GetType(Integer))
                Dim children = Rows(d.Tables("G_Child")).Where(Function(r) Int(r, "SchoolID") = schoolId).
                    OrderBy(Function(r) Txt(r, "LastName")).ThenBy(Function(r) Txt(r, "FirstName")).ThenBy(Function(r) Int(r, "PersonID"))
                For Each c As DataRow In children
                    Dim udf As DataRow = FieldValue(d, fieldId, Int(c, "PersonID"))
                    rs.Row(Int(c, "PersonID"), Txt(c, "FirstName"), Txt(c, "Middle"), Txt(c, "LastName"),
                           If(IsDBNull(c("DOB")), #1/1/1900#, CDate(c("DOB"))),
                           If(udf Is Nothing, -1, Int(udf, "UserDefinedDataID")), If(udf Is Nothing, 0, Int(udf, "DecValue")))
                Next
                Return Outcome.Of1(rs)
            End Function)
    End Function

    ''' <summary>
    ''' Time cards at the school, of children holding a value in the field, whose punch-in or
    ''' punch-out date lies between the dates (inclusive); ordered by child.
    ''' </summary>
    Private Function TimeCards(s As Session, a As Args) As Outcome
        Dim schoolId As Integer = a.Int("SchoolID"), fieldId As Integer = a.Int("UdfFieldId")
        Dim first As Date = a.Dat("StartDate"), last As Date = a.Dat("EndDate")
        Return Store.Read(s,
            Function(d)
                Dim rs As New ResultSet()
                rs.Col("KAChildId", GetType(Integer)).Col("PunchInDate", GetType(Date)).Col("PunchInMinute", GetType(Integer))
                rs.Col("PunchOutDate", GetType(Date)).Col("PunchOutMinute", GetType(Integer)).Col("ModifiedCount", GetType(Integer))
                Dim inRange = Function(r As DataRow, c As String) Not IsDBNull(r(c)) AndAlso CDate(r(c)) >= first AndAlso CDate(r(c)) <= last
                Dim cards = From card In Rows(d.Tables("AR_TimeCard"))
                            Where Int(card, "SchoolID") = schoolId AndAlso (inRange(card, "PunchInDate") OrElse inRange(card, "PunchOutDate"))
                            Let udf = FieldValue(d, fieldId, Int(card, "PersonID"))
                            Where udf IsNot Nothing
                            Order By Int(udf, "DecValue"), Int(card, "PersonID"), CDate(card("PunchInDate")), Int(card, "PunchInMinute"), Int(card, "TimeCardID")
                            Select card, udf
                For Each c In cards
                    rs.Row(Int(c.udf, "DecValue"), c.card("PunchInDate"), Int(c.card, "PunchInMinute"),
                           c.card("PunchOutDate"), Int(c.card, "PunchOutMinute"), Int(c.card, "ModifiedCount"))
                Next
                Return Outcome.Of1(rs)
            End Function)
    End Function

    ' ---- event log ----------------------------------------------------------------------------

    Private Function EventLogInsert(s As Session, a As Args) As Outcome
        Dim values As New Dictionary(Of String, Object) From {
            {"Severity", a.Int("Severity")}, {"EventType", a.Int("EventType")}, {"Component", a.Int("Component")},
            {"EventDate", a.Dat("EventDate")}, {"ZalnevelUserID", a.Int("ZalnevelUserID")}, {"Computer", a.Str("Computer")},
            {"EventMessage", a.Str("EventMessage")}, {"SchoolID", a.Int("SchoolID")}}
        Return InsertRow(s, "G_EventLog", "EventLogID", values)
    End Function
End Module
